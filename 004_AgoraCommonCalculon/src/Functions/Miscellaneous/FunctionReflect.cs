/*
 * Implements REFLECT, which returns the value of its single argument, or the first element when
 * that argument is a collection, in the source's own data type. ToValue chooses the typed accessor
 * from the source's ReturnType and records that type. ReturnType reports the recorded type, so it
 * is Unknown until ToValue has run at least once. ToNumberValue goes through ToValue and unboxes
 * the result.
 */
using System;
using System.Collections.Generic;

namespace Agora.Common.Calculon.Functions.Miscellaneous
{
    internal class FunctionReflect : FunctionBase
    {
        private const string _functionName = "REFLECT";
        private List<Calculatable> _parameters;
        /// <summary>
        /// Starts as Unknown and is assigned on every path through ToValue.
        /// </summary>
        private Identities _resultDataType = Identities.Unknown;


        public FunctionReflect(string parameters, ReferenceProviderList providers)
        {
            //Resolve parameters
            ResolveParameters(parameters, providers);
            _parameters =Parameters;

            // Exactly one argument is accepted. Any other count throws during construction instead
            // of being recorded on the provider list.
            if (Parameters.Count != 1)
                throw new InvalidFunctionParameterException(_functionName, "Requires 1 parameter");
        }

        #region Function overrides

        /// <summary>
        /// string DisplayFunction()
        /// </summary>
        /// <returns></returns>
        public override string Display()
        {
            //Returns a representation of the function for display on screen only. This
            //function will not be used in the calculation.
            return DisplayFunction(_functionName);
        }
       

        /// <summary>
        /// object ToValue()
        /// </summary>
        /// <returns></returns>
        public override object ToValue()
        {
               Calculatable internalValue;
                object returnValue;

                // For a collection only element 0 is read, and later elements are never evaluated.
                if (_parameters[0].IsCollection)
                {
                    internalValue = _parameters[0].Collection[0];
                    // The element's own type decides which accessor is used, so a Date element
                    // returns a DateTime whatever the collection holds elsewhere.
                    Identities paramDataType = internalValue.ReturnType;
                    switch (paramDataType)
                    {
                        case Identities.Number:
                            _resultDataType = Identities.Number;
                            return internalValue.ToNumberValue();
                        case Identities.String:
                            _resultDataType = Identities.String;
                            return internalValue.ToStringValue();
                        case Identities.Date:
                            _resultDataType = Identities.Date;
                            return internalValue.ToDateTimeValue();
                        case Identities.Boolean:
                            _resultDataType = Identities.Boolean;
                            return internalValue.ToBooleanValue();
                        // An Unknown source is evaluated first and its ReturnType is read only
                        // afterwards, because evaluation is what settles the type.
                        default: //unkown
                            returnValue = internalValue.ToValue();
                            _resultDataType = internalValue.ReturnType;
                            return returnValue;
                    }
                }
                else
                {
                    // Here the argument itself is the value, so the same type dispatch applies to
                    // it directly.
                    switch (Parameters[0].ReturnType)
                    {
                        case Identities.Number:
                            _resultDataType = Identities.Number;
                            return Parameters[0].ToNumberValue();
                        case Identities.String:
                            _resultDataType = Identities.String;
                            return Parameters[0].ToStringValue();
                        case Identities.Date:
                            _resultDataType = Identities.Date;
                            return Parameters[0].ToDateTimeValue();
                        case Identities.Boolean:
                            _resultDataType = Identities.Boolean;
                            return Parameters[0].ToBooleanValue();
                        default: //unkown
                            returnValue = Parameters[0].ToValue();
                            _resultDataType = Parameters[0].ReturnType;
                            return returnValue;
                    }
                }
            
        }
        
        public override decimal ToNumberValue()
        {
            // The cast unboxes, so it succeeds only when ToValue returned a decimal, as the Number
            // branches do. A string, date or boolean result throws InvalidCastException.
            return (decimal)ToValue();
        }


        /// <summary>
        /// Calculatable.Identities ReturnType
        /// </summary>
        public override Identities ReturnType
        {
            // Follows the most recent ToValue call, so two evaluations whose sources resolved to
            // different types report different types.
            get
            {
                // Returns the data type that the function resolves into. This
                // function does not check for the integrity of the function, but
                // assumes it has been checked earlier.
                return _resultDataType;
            }
        }

        public override int ParameterDescriptionCount
        {
            get
            {
                return 1;
            }
        }

        public override string GetParameterDescriptionAt(int index)
        {
            return "REFLECT(parameter)";
        }

        public override bool IsAggregator
        {
            get
            {
                return true;
            }
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns back the first value.";
        }

        #endregion
    }
}
