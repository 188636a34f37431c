/*
 * Evaluates TYPE, which returns the numeric value of its argument's Identities return type, or 16
 * when the argument carries an error. Errors met while the constructor resolves the argument set a
 * flag, and ToNumberValue returns 16 for it before reading Parameters. Otherwise an argument of
 * unknown type is evaluated first, and a reference's ErrorType is checked before the type is
 * converted to a number.
 */
using Agora.Common.Calculon.Calculations;

namespace Agora.Common.Calculon.Functions.Information
{
    internal class FunctionType : FunctionBase
    {
        private const string _functionName = "TYPE";
        /// <summary>
        /// Set when resolution threw or recorded new exceptions on the providers; those exceptions
        /// are removed so TYPE can report 16.
        /// </summary>
        private bool _IsErrorDuringCtor = false;

        public FunctionType(string parameters, ReferenceProviderList providers)
        {
            var exceptionCount = providers.ExceptionCount;
            try
            {
                ResolveParameters(parameters, providers);
            }
            catch
            {
                _IsErrorDuringCtor = true;
                return;
            }

            if (providers.ExceptionCount != exceptionCount)
            {
                // remove any reference exception
                providers.RemoveException(providers.ExceptionCount - exceptionCount);
                _IsErrorDuringCtor = true;
                return;
            }

            // make sure parameters count is correct
            if (Parameters.Count != 1)
            {
                throw new InvalidFunctionParameterException(_functionName, "Requires 1 parameter");
            }
        }

        public override string Display()
        {
            return DisplayFunction(_functionName);
        }

        public override object ToValue()
        {
            return ToNumberValue();
        }

        public override decimal ToNumberValue()
        {
            if (_IsErrorDuringCtor)
            {
                // this ctor checking that we don't have errors
                return 16m;
            }
            if (Parameters[0].IsCollection)
            {
                var enumerator = Parameters[0].GetEnumerator();
                while (enumerator.MoveNext())
                {
                    // This evaluation is not wrapped in a try, so an exception from it leaves
                    // ToNumberValue rather than becoming 16.
                    if (enumerator.Current.ReturnType == Identities.Unknown)
                    {
                        enumerator.Current.ToValue();
                    }
                    // Only the first element is examined: it gives 16 for a reference with an
                    // error, or its own type otherwise.
                    if (enumerator.Current is CalculationReference &&
                        (enumerator.Current as CalculationReference).ErrorType != ErrorType.None)
                    {
                        return 16m;
                    }
                    return (decimal)enumerator.Current.ReturnType;
                }
            }
            else
            {
                if (Parameters[0].ReturnType == Identities.Unknown)
                {
                    Parameters[0].ToValue();
                }
                // A reference with an error gives 16; one without an error falls through to its
                // type.
                if (Parameters[0].IsReference)
                {
                    var identity = (CalculationIdentity)Parameters[0];
                    if (identity.Reference.ErrorType != ErrorType.None)
                    {
                        return 16m;
                    }
                }
                return (decimal)Parameters[0].ReturnType;
            }

            // nothing to act upon
            return (decimal)Parameters[0].ReturnType;
        }

        public override Identities ReturnType
        {
            get { return Identities.Number; }
        }

        public override int ParameterDescriptionCount
        {
            get { return 1; }
        }

        public override string GetParameterDescriptionAt(int index)
        {
            return "TYPE(value)";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns a number indicating the data type of the value.";
        }
    }
}
