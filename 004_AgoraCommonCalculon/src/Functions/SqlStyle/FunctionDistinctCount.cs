/*
 * Implements DISTINCTCOUNT, the number of distinct values in one collection of numbers, strings,
 * dates or booleans. The constructor requires a single argument and records an error unless it is
 * a collection of a known type. ToValue creates a dictionary, used as a set, for the collection's
 * declared type only. It then walks the elements once, adding each new value and incrementing the
 * count. Elements typed Unknown are evaluated first and then routed by the type they resolve to.
 */
using System;
using System.Collections.Generic;

namespace Agora.Common.Calculon.Functions.SqlStyle
{
    internal class FunctionDistinctCount : FunctionBase
    {
        private const string _functionName = "DISTINCTCOUNT";
        /// <summary>
        /// Sets of values already counted, one per supported type. ToValue creates only the set
        /// that matches the collection's declared type.
        /// </summary>
        private Dictionary<decimal, decimal> _resultNumber;
        private Dictionary<string, string> _resultString;
        private Dictionary<DateTime, DateTime> _resultDateTime;
        private Dictionary<bool, bool> _resultBoolean;

        public FunctionDistinctCount(string parameters, ReferenceProviderList providers)
        {
            //Resolve parameters
            ResolveParameters(parameters, providers);

            if (Parameters.Count != 1)
                throw new InvalidFunctionParameterException(_functionName, "Requires 1 parameter");

            // Records an error, without throwing, when the collection's type is Unknown or the
            // argument is a single value. Both checks are evaluated.
            if ((Parameters[0].ReturnType == Identities.Unknown) | !Parameters[0].IsCollection)
                providers.AddException(new InvalidFunctionParameterException(_functionName, "Only collections of fixed data types are supported"));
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
            //For performance type is not checked 
            object internalValue;

            // Count of distinct values, held as a decimal so that ToValue returns a decimal,
            // matching ReturnType Number.
            decimal Tmp = 0;

            decimal tmpNum;
            string TmpStr;
            DateTime TmpDate;
            bool TmpBool;

            // The set is chosen from the collection's declared type, so the elements are expected
            // to resolve to that same type. A collection whose type is Unknown throws "Invalid
            // data type" here, before any element is read.
            if (Parameters.Count != 0)
                switch (Parameters[0].ReturnType)
                {
                    case Identities.Number:
                        _resultNumber = new Dictionary<decimal, decimal>(Parameters[0].GetEnumeratorSize);
                        break;
                    case Identities.String:
                        _resultString = new Dictionary<string, string>(Parameters[0].GetEnumeratorSize);
                        break;
                    case Identities.Date:
                        _resultDateTime = new Dictionary<DateTime, DateTime>(Parameters[0].GetEnumeratorSize);
                        break;
                    case Identities.Boolean:
                        // Two slots are enough because a boolean set can hold only true and false,
                        // so this count never exceeds 2.
                        _resultBoolean = new Dictionary<bool, bool>(2);
                        break;
                    default:
                        throw new Exception("Invalid data type");
                }
            
            // Each element is visited once, in the order the collection's enumerator yields them.
            IEnumerator<Calculatable> innerFunctionEnum = Parameters[0].GetEnumerator();
            while (innerFunctionEnum.MoveNext())
            {
                Identities internalIdentity = innerFunctionEnum.Current.ReturnType;

                switch (internalIdentity)
                {
                    case Identities.Number:
                        tmpNum = innerFunctionEnum.Current.ToNumberValue();
                        // Only the first occurrence of a value is counted, so 3, 5, 3 gives a
                        // count of 2.
                        if (!_resultNumber.ContainsKey(tmpNum))
                        {
                            _resultNumber.Add(tmpNum, tmpNum);
                            Tmp++;
                        }
                        break;
                    case Identities.String:
                        TmpStr = innerFunctionEnum.Current.ToStringValue();
                        // Strings use the default comparer, which is case-sensitive, so "A" and
                        // "a" are counted as two values.
                        if (!_resultString.ContainsKey(TmpStr))
                        {
                            _resultString.Add(TmpStr, TmpStr);
                            Tmp++;
                        }
                        break;
                    case Identities.Date:
                        TmpDate = innerFunctionEnum.Current.ToDateTimeValue();
                        // DateTime equality compares ticks, so two values on the same day with
                        // different times of day are counted separately.
                        if (!_resultDateTime.ContainsKey(TmpDate))
                        {
                            _resultDateTime.Add(TmpDate, TmpDate);
                            Tmp++;
                        }
                        break;
                    case Identities.Boolean:
                        TmpBool = innerFunctionEnum.Current.ToBooleanValue();
                        if (!_resultBoolean.ContainsKey(TmpBool))
                        {
                            _resultBoolean.Add(TmpBool, TmpBool);
                            Tmp++;
                        }
                        break;
                    case Identities.Unknown:
                        // Evaluated before its ReturnType is read, because evaluation settles the
                        // type. The boxed value is then unboxed according to that type.
                        internalValue = innerFunctionEnum.Current.ToValue();
                        switch (innerFunctionEnum.Current.ReturnType)
                        {
                            case Identities.Number:
                                tmpNum = (decimal)internalValue;
                                if (!_resultNumber.ContainsKey(tmpNum))
                                {
                                    _resultNumber.Add(tmpNum, tmpNum);
                                    Tmp++;
                                }
                                break;
                            case Identities.String:
                                TmpStr = (string)internalValue;
                                if (!_resultString.ContainsKey(TmpStr))
                                {
                                    _resultString.Add(TmpStr, TmpStr);
                                    Tmp++;
                                }
                                break;
                            case Identities.Date:
                                TmpDate = (DateTime)internalValue;
                                if (!_resultDateTime.ContainsKey(TmpDate))
                                {
                                    _resultDateTime.Add(TmpDate, TmpDate);
                                    Tmp++;
                                }
                                break;
                            case Identities.Boolean:
                                TmpBool = (bool)internalValue;
                                if (!_resultBoolean.ContainsKey(TmpBool))
                                {
                                    _resultBoolean.Add(TmpBool, TmpBool);
                                    Tmp++;
                                }
                                break;
                            default:
                                // An Unknown element that resolves to none of the four supported
                                // types throws, with a message saying all elements must share one
                                // type.
                                throw new InvalidFunctionParameterException(_functionName, "All parameters must be of the same type");
                        }
                        break;
                    default:
                        // An element with any other known type ends evaluation with a generic
                        // Exception.
                        throw new Exception("Internal error");
                }
            }

          
            // An empty collection gives 0, unlike DISTINCTAVERAGE, which returns null.
            return Tmp;
            
        }

        /// <summary>
        /// Calculatable.Identities ReturnType
        /// </summary>
        public override Identities ReturnType
        {
            // Always Number, because the result is a count whatever the element type is.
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
            return "DISTINCTCOUNT(FixedDataTypeCollection)";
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
            return "Return the count of distinct values in a fixed type collection.";
        }

        #endregion
    }
}
