/*
 * Implements PRODUCT, multiplying every numeric value among its arguments, where an argument may
 * be a single value or a collection whose elements are each taken in. The public constructor
 * parses a parameter string. The internal one takes ready-made parameters and turns on a subtotal
 * mode that skips single arguments flagged IgnoreHiddenValues. ToNumberValue does the work and
 * sets _isNoNonEmptyCollectionsDetected, which ToValue reads right after calling it to choose
 * between the product and null.
 */
using System.Collections.Generic;

namespace Agora.Common.Calculon.Functions.MathAndTrig
{
    class FunctionProduct : FunctionBase
    {
        const string _functionName = "PRODUCT";

        /// <summary>
        /// Set while an empty collection has been met and no element has yet been enumerated. It
        /// keeps its value between evaluations and is cleared only when an element is enumerated.
        /// </summary>
        bool _isNoNonEmptyCollectionsDetected = false;

        /// <summary>
        /// True only for objects built by the internal constructor.
        /// </summary>
        bool _isSubtotalMode;
        internal FunctionProduct(List<Calculatable> parameters, ReferenceProviderList providers)
        {
            this.Parameters = parameters;
            this._isSubtotalMode = true;
            Validate(providers);
        }

        public FunctionProduct(string parameters, ReferenceProviderList providers)
        {
            ResolveParameters(parameters, providers);
            Validate(providers);
        }

        /// <summary>
        /// Only the count is checked, requiring at least one argument; non-numbers are never
        /// reported and are skipped during evaluation.
        /// </summary>
        private void Validate(ReferenceProviderList providers)
        {
            if (this.Parameters.Count == 0)
                throw new InvalidFunctionParameterException(_functionName, "Requires 1 or more parameters");

        }

        public override string Display()
        {
            return DisplayFunction(_functionName);
        }

        public override object ToValue()
        {
            // ToNumberValue must run first because it sets the flag read next; when that flag is
            // set, null is returned instead of the number.
            decimal result = ToNumberValue();

            if (_isNoNonEmptyCollectionsDetected)
                return null;

            return result;
        }

        public override decimal ToNumberValue()
        {
            // Starting at 1 lets the first number multiply in unchanged.
            decimal result = 1;
            bool atLeastOneNumber = false;
            object d;
            // Becomes true once any collection has yielded an element; from then on an empty
            // collection no longer sets the flag.
            bool emptyCollectionCheckStillValid = false;

            for (int i = 0; i < this.Parameters.Count; i++)
            {
                if (this.Parameters[i].IsCollection)
                {
                    IEnumerator<Calculatable> elementEnumerator = this.Parameters[i].GetEnumerator();
                    // Example: PRODUCT over one empty range sets the flag, ToNumberValue returns 0
                    // because no number was seen, and ToValue gives null.
                    if (!emptyCollectionCheckStillValid && this.Parameters[i].GetEnumeratorSize == 0)
                        _isNoNonEmptyCollectionsDetected = true;

                    while (elementEnumerator.MoveNext())
                    {
                        emptyCollectionCheckStillValid = true;
                        _isNoNonEmptyCollectionsDetected = false;

                        // Elements of other types, such as text or booleans, are passed over; an
                        // Unknown element is evaluated and used only if its ReturnType then reads
                        // Number.
                        switch (elementEnumerator.Current.ReturnType)
                        {
                            case Identities.Number:
                                result *= elementEnumerator.Current.ToNumberValue();
                                atLeastOneNumber = true;
                                break;
                            case Identities.Unknown:
                                d = elementEnumerator.Current.ToValue();
                                if (elementEnumerator.Current.ReturnType == Identities.Number)
                                {
                                    result *= (decimal)d;
                                    atLeastOneNumber = true;
                                }
                                break;
                            default:
                                break;
                        }
                    }
                }
                else
                {
                    // In subtotal mode, single arguments flagged IgnoreHiddenValues are left out;
                    // elements of collections are not checked for this flag.
                    if (_isSubtotalMode && Parameters[i].IgnoreHiddenValues)
                        continue;

                    switch (this.Parameters[i].ReturnType)
                    {
                        case Identities.Number:
                            result *= this.Parameters[i].ToNumberValue();
                            atLeastOneNumber = true;
                            break;
                        case Identities.Unknown:
                            d = this.Parameters[i].ToValue();
                            if (this.Parameters[i].ReturnType == Identities.Number)
                            {
                                result *= (decimal)d;
                                atLeastOneNumber = true;
                            }
                            break;
                        default:
                            break;
                    }
                }
            }

            // With no number found the result is 0, not the starting 1. For example, PRODUCT of
            // only text gives 0, while values 2, 3 and 4 give 24.
            if (!atLeastOneNumber)
                return 0;

            return result;
        }

        public override Identities ReturnType
        {
            get { return Identities.Number; }
        }

        public override string GetParameterDescriptionAt(int index)
        {
            return "PRODUCT(number1, [number2], ...)";
        }

        public override bool IsAggregator
        {
            get { return true; }
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Multiplies numeric arguments.";
        }
    }
}
