/*
 * Implements DISTINCTAVERAGE, the mean of the distinct numbers in one numeric collection. The
 * constructor requires a single argument and records an error unless it is a collection typed as
 * Number. ToValue walks the collection once and keeps the values it has seen in a dictionary, so
 * each value adds to the sum and count only the first time. It then divides the sum by the count.
 */
using System;
using System.Collections.Generic;

namespace Agora.Common.Calculon.Functions.SqlStyle
{
    internal class FunctionDistinctAverage : FunctionBase
    {
        private const string _functionName = "DISTINCTAVERAGE";
        /// <summary>
        /// Used as a set of values already counted. It is rebuilt on every ToValue call so that an
        /// earlier evaluation does not affect the next one.
        /// </summary>
        private Dictionary<decimal, decimal> _resultNumber;

        public FunctionDistinctAverage(string parameters, ReferenceProviderList providers)
        {
            //Resolve parameters
            ResolveParameters(parameters, providers);

            if (Parameters.Count != 1)
                throw new InvalidFunctionParameterException(_functionName, "Requires 1 parameter");

            // Both conditions are evaluated. A collection that is not numeric, or a single value,
            // records one error on the provider list but does not stop construction.
            if ((Parameters[0].ReturnType != Identities.Number)| !Parameters[0].IsCollection)
                providers.AddException(new InvalidFunctionParameterException(_functionName, "Only collections of numeric fixed data types are supported"));
                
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
            //For performance the type will not be check everywhere
            object internalValue;

            decimal TmpCount = 0;
            decimal TmpSum = 0;
            decimal TmpNum;

            // Presized to the collection's enumerator size so the dictionary does not need to grow
            // while it fills.
            if(Parameters.Count !=0)
             _resultNumber = new Dictionary<decimal, decimal>(Parameters[0].GetEnumeratorSize);
            
            // Each element is read once, in the order the collection's enumerator yields them.
            IEnumerator<Calculatable> innerFunctionEnum = Parameters[0].GetEnumerator();
            while (innerFunctionEnum.MoveNext())
            {
                Identities internalIdentity = innerFunctionEnum.Current.ReturnType;

                switch (internalIdentity)
                {
                    case Identities.Number:
                        TmpNum = innerFunctionEnum.Current.ToNumberValue();
                        // Duplicates are skipped for both the sum and the count. For 2, 2 and 4
                        // the set holds 2 and 4, the sum is 6, the count is 2 and the result is 3.
                        if (!_resultNumber.ContainsKey(TmpNum))
                        {
                            _resultNumber.Add(TmpNum, TmpNum);
                            TmpSum += TmpNum;
                            TmpCount++;
                        }
                        break;
                    case Identities.Unknown:
                        // An Unknown element is evaluated first, and only then is its ReturnType
                        // read. Any result other than Number throws the parameter exception.
                        internalValue = innerFunctionEnum.Current.ToValue();
                        switch (innerFunctionEnum.Current.ReturnType)
                        {
                            case Identities.Number:
                                TmpNum = (decimal)internalValue;
                                if (!_resultNumber.ContainsKey(TmpNum))
                                {
                                    _resultNumber.Add(TmpNum, TmpNum);
                                    TmpSum += TmpNum;
                                    TmpCount++;
                                }
                                break;
                            default:
                                throw new InvalidFunctionParameterException(_functionName, "All parameters must be numeric");
                        }
                        break;
                    // An element already typed as anything other than Number or Unknown throws a
                    // generic Exception, not the parameter exception.
                    default:
                        throw new Exception("Internal error");
                }
            }

            // An empty collection returns null rather than zero, even though ReturnType still
            // reports Number.
            if (TmpCount == 0)
                return null;
            else
                return TmpSum / TmpCount;
        }

        /// <summary>
        /// Calculatable.Identities ReturnType
        /// </summary>
        public override Identities ReturnType
        {
            get
            {
                // Returns the data type that the function resolves into. This
                // function does not check for the integrity of the function, but
                // assumes it has been checked earlier.
                return Identities.Number;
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
            return "DISTINCTAVERAGE(NumericFixedDataTypeCollection)";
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
            return "Return the avarage of distinct values in a numeric fixed type collection.";
        }

        #endregion
    }
}
