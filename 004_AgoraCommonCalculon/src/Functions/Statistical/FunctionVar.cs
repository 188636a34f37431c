/*
 * Computes the sample variance of the numbers found in single parameters and collections. The
 * constructor checks that enough values can be present. ToNumberValue gathers the numbers and
 * their sum into a list and passes both to GetVariance. ToValue turns the result into null when
 * the constructor error flag or the empty-collection flag was set. The internal constructor builds
 * a subtotal variant that skips single parameters marked to ignore hidden values.
 */
using System;
using System.Collections.Generic;

namespace Agora.Common.Calculon.Functions.Statistical
{
    class FunctionVar : FunctionBase
    {
        const string _functionName = "VAR";

        /// <summary>
        /// True after ToNumberValue when a size-zero collection was met before any collection item
        /// and no collection item followed; single values never clear it.
        /// </summary>
        bool _isNoNonEmptyCollectionsDetected = false;

        bool _isSubtotalMode = false;

        /// <summary>
        /// Set only by the subtotal constructor for a lone empty collection, so that ToValue
        /// returns null without evaluating.
        /// </summary>
        bool _isCtorError = false;

        internal FunctionVar(List<Calculatable> parameters, ReferenceProviderList providers)
        {
            Parameters = parameters;
            _isSubtotalMode = true;
            Validate(providers);
        }

        public FunctionVar(string parameters, ReferenceProviderList providers)
        {
            ResolveParameters(parameters, providers);
            Validate(providers);
        }

        void Validate(ReferenceProviderList providers)
        {
            // True here means the count check has failed and the constructor throws.
            bool isParamCountOk = false;

            // Two or more parameters always pass. With one parameter, only a collection of more
            // than one cell passes, and in subtotal mode an empty collection is recorded as an
            // error instead of throwing. Example: VAR(A1:A3) passes, while VAR(A1) and VAR(A1:A1)
            // throw.
            if (Parameters.Count < 2)
            {
                isParamCountOk = true;
                if (Parameters.Count == 1 && Parameters[0].IsCollection)
                {
                    if (_isSubtotalMode && Parameters[0].GetEnumeratorSize == 0)
                    {
                        _isCtorError = true;
                        return;
                    }

                    if (Parameters[0].GetEnumeratorSize > 1)
                    {
                        isParamCountOk = false;
                    }
                }

                if (isParamCountOk)
                    throw new InvalidFunctionParameterException(_functionName, "Requires 2 or more parameters");
            }
        }

        public override string Display()
        {
            return DisplayFunction(_functionName);
        }

        public override object ToValue()
        {
            if (_isCtorError)
                return null;

            decimal variance = ToNumberValue();
            if (_isNoNonEmptyCollectionsDetected)
                return null;
            else
                return variance;
        }

        public override decimal ToNumberValue()
        {
            List<decimal> list = new List<decimal>(Parameters.Count);
            decimal sum = 0;

            object item;
            decimal number;
            bool isCollectionItemProcessed = false;

            for (int i = 0; i < Parameters.Count; i++)
            {
                if (Parameters[i].IsCollection)
                {
                    // Capacity grows by each collection's size, so the list does not resize while
                    // that collection's items are added.
                    list.Capacity += Parameters[i].GetEnumeratorSize;

                    IEnumeratorCalculon<Calculatable> enumerator = Parameters[i].GetEnumerator();
                    if (!isCollectionItemProcessed && Parameters[i].GetEnumeratorSize == 0)
                        _isNoNonEmptyCollectionsDetected = true;

                    while (enumerator.MoveNext())
                    {
                        isCollectionItemProcessed = true;
                        _isNoNonEmptyCollectionsDetected = false;

                        // The type is read per item here; each Unknown item is evaluated and kept
                        // only if it then reports Number.
                        switch (enumerator.Current.ReturnType)
                        {
                            case Identities.Number:
                                number = enumerator.Current.ToNumberValue();
                                list.Add(number);
                                sum += number;
                                break;
                            case Identities.Unknown:
                                item = enumerator.Current.ToValue();
                                if (enumerator.Current.ReturnType == Identities.Number)
                                {
                                    number = (decimal)item;
                                    list.Add(number);
                                    sum += number;
                                }
                                break;
                        }
                    }
                }
                else
                {
                    if (_isSubtotalMode && Parameters[i].IgnoreHiddenValues)
                        continue;

                    switch (Parameters[i].ReturnType)
                    {
                        case Identities.Number:
                            number = Parameters[i].ToNumberValue();
                            list.Add(number);
                            sum += number;
                            break;
                        case Identities.Unknown:
                            item = Parameters[i].ToValue();
                            if (Parameters[i].ReturnType == Identities.Number)
                            {
                                number = (decimal)item;
                                list.Add(number);
                                sum += number;
                            }
                            break;
                    }
                }
            }

            // With no numeric values at all the result is 0.
            if (list.Count == 0)
                return 0.0M;

            // get variance
            return GetVariance(list, sum);
        }

        public override Identities ReturnType
        {
            get
            {
                return Identities.Number;
            }
        }

        public override string GetParameterDescriptionAt(int index)
        {
            return $"{_functionName}(number1, [number2], ...)";
        }

        public override bool IsAggregator => true;

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns the variance on a number sample.";
        }

        /// <summary>
        /// Expects sum to be the total of values. It divides the squared deviations by the count
        /// minus one, which gives the sample variance. Example: 2, 4 and 6 give a sum of 12 and an
        /// average of 4, squared deviations of 4, 0 and 4, and 8 / 2 = 4. Each square is computed
        /// in double through Math.Pow and converted back to decimal.
        /// </summary>
        static public decimal GetVariance(List<decimal> values, decimal sum)
        {
            decimal average = sum / values.Count;
            decimal sumSquare = 0;

            for (int i = 0; i < values.Count; i++)
            {
                sumSquare += (decimal)Math.Pow((double)(values[i] - average), 2);
            }

            return sumSquare / (values.Count - 1);
        }
    }
}
