/*
 * Computes MIN over single values and collections. Before the first evaluation, ResolveDataType
 * picks the mode. When every parameter is a collection of one shared known type, ToValue hands the
 * work to FunctionMinA with the same parameters; otherwise ToNumberValue scans all numeric values
 * for the smallest. ToNumberValue also sets _isNoNonEmptyCollectionsDetected, which ToValue reads
 * right after the call to return null instead of a number. The internal constructor builds a
 * subtotal variant that is fixed to number mode and skips single parameters marked to ignore
 * hidden values.
 */
using System.Collections.Generic;
using Agora.Common.Calculon.Calculations;

namespace Agora.Common.Calculon.Functions.Statistical
{
    class FunctionMin : FunctionBase
    {
        const string _functionName = "MIN";

        /// <summary>
        /// Set by ResolveDataType on the first use of ToValue or ReturnType, or up front by the
        /// internal constructor, so the mode is worked out only once.
        /// </summary>
        bool _isDataTypeResolved = false;
        Identities _dataType = Identities.Unknown;

        bool _isFixedDataTypeCollectionMode = false;

        bool _isSubtotalMode = false;
        /// <summary>
        /// True after ToNumberValue only if that call met a collection of size zero and processed
        /// no item or single value at all.
        /// </summary>
        bool _isNoNonEmptyCollectionsDetected = false;
        /// <summary>
        /// Only read in fixed data type mode, where it is passed to FunctionMinA; the internal
        /// constructor leaves it unset and also switches that mode off.
        /// </summary>
        ReferenceProviderList _providers;

        internal FunctionMin(List<Calculatable> parameters, ReferenceProviderList providers)
        {
            Parameters = parameters;
            // The subtotal variant always takes the number path and never runs type resolution.
            _isSubtotalMode = true;
            Validate(providers);

            _isDataTypeResolved = true;
            _isFixedDataTypeCollectionMode = false;
            _dataType = Identities.Number;
        }

        public FunctionMin(string parameters, ReferenceProviderList providers)
        {
            ResolveParameters(parameters, providers);
            _providers = providers;

            Validate(providers);
        }

        void Validate(ReferenceProviderList providers)
        {
            if (Parameters.Count == 0)
                throw new InvalidFunctionParameterException(_functionName, "Requires 1 or more parameters");
        }

        public override string Display()
        {
            return DisplayFunction(_functionName);
        }

        public override object ToValue()
        {
            // resolve the exit data type
            if (!_isDataTypeResolved)
                ResolveDataType();

            if (!_isFixedDataTypeCollectionMode)
            {
                // ToNumberValue has to run before the flag is read, because it sets the flag
                // during its scan.
                decimal defaultMinValue = ToNumberValue();
                if (_isNoNonEmptyCollectionsDetected)
                    return null;
                else
                    return defaultMinValue;
            }
            else // fixed data type mode
            {
                // FunctionMinA finds the minimum for the shared type, and its ReturnType then
                // becomes this function's result type.
                Calculatable closure = new FunctionMinA(Parameters, _providers);
                object retValue = closure.ToValue();
                _dataType = closure.ReturnType;
                return retValue;
            }
        }

        public override decimal ToNumberValue()
        {
            // Starting at decimal.MaxValue lets the first smaller numeric value replace it;
            // isInitialValueStored records that a replacement happened.
            decimal defaultMinValue = decimal.MaxValue;   // has to be a default value
            bool isInitialValueStored = false;
            object currentItem;
            bool isCollectionItemProcessed = false;

            for (int i = 0; i < Parameters.Count; i++)
            {
                if (Parameters[i].IsCollection)
                {
                    IEnumeratorCalculon<Calculatable> enumerator = Parameters[i].GetEnumerator();
                    // Only a size-zero collection seen before any processed item raises the flag,
                    // and any item processed later clears it again.
                    if (!isCollectionItemProcessed && Parameters[i].GetEnumeratorSize == 0)
                        _isNoNonEmptyCollectionsDetected = true;

                    while (enumerator.MoveNext())
                    {
                        isCollectionItemProcessed = true;
                        // Cleared for every enumerated item, even an empty cell that the next line
                        // skips.
                        _isNoNonEmptyCollectionsDetected = false;

                        if (((CalculationReference)enumerator.Current).IsEmpty)
                            continue;

                        // The switch uses the collection's type, not each item's. For an Unknown
                        // collection each item is evaluated, and only items that turn out to be
                        // numbers count; collections of other known types add nothing here.
                        switch (Parameters[i].ReturnType)
                        {
                            case Identities.Number:
                                if (enumerator.Current.ToNumberValue() < defaultMinValue)
                                {
                                    defaultMinValue = enumerator.Current.ToNumberValue();
                                    isInitialValueStored = true;
                                }
                                break;
                            case Identities.Unknown:
                                currentItem = enumerator.Current.ToValue();
                                if (enumerator.Current.ReturnType == Identities.Number && (decimal)currentItem < defaultMinValue)
                                {
                                    defaultMinValue = (decimal)currentItem;
                                    isInitialValueStored = true;
                                }
                                break;
                        }
                    }
                }
                else
                {
                    // In subtotal mode, single parameters marked IgnoreHiddenValues drop out
                    // before they can clear the flag.
                    if (_isSubtotalMode && Parameters[i].IgnoreHiddenValues)
                        continue;

                    // A single reference to an empty cell is skipped, just as empty cells inside
                    // collections are.
                    if (Parameters[i].IsReference && ((CalculationIdentity)Parameters[i]).Reference.IsEmpty)
                        continue;

                    isCollectionItemProcessed = true;
                    _isNoNonEmptyCollectionsDetected = false;

                    switch (Parameters[i].ReturnType)
                    {
                        case Identities.Number:
                            if (Parameters[i].ToNumberValue() < defaultMinValue)
                            {
                                defaultMinValue = Parameters[i].ToNumberValue();
                                isInitialValueStored = true;
                            }
                            break;
                        case Identities.Unknown:
                            currentItem = Parameters[i].ToValue();
                            if (Parameters[i].ReturnType == Identities.Number && (decimal)currentItem < defaultMinValue)
                            {
                                defaultMinValue = (decimal)currentItem;
                                isInitialValueStored = true;
                            }
                            break;
                    }
                }
            }

            if (!isInitialValueStored)      // only true if all values are empties (hence min value cannot be evaluated
                defaultMinValue = 0.0M;
            return defaultMinValue;
        }

        public override Identities ReturnType
        {
            get
            {
                // resolve the exit data type
                if (!_isDataTypeResolved)
                    ResolveDataType();
                return _dataType;
            }
        }

        void ResolveDataType()
        {
            // if at least one non empty collection is encounterd execute fixed type mode
            _isFixedDataTypeCollectionMode = true;

            Identities dataType = Identities.Unknown;

            // Example: MIN(A1:A3, B1:B3) with two date ranges keeps fixed mode with the date type.
            // MIN(A1:A3, 5) leaves the loop at the single value, and a first collection of Unknown
            // type also leaves it, so both fall back to number.
            for (int i = 0; i < Parameters.Count; i++)
            {
                if (!Parameters[i].IsCollection)
                {
                    _isFixedDataTypeCollectionMode = false;
                    break;
                }

                if (i == 0)
                {
                    dataType = Parameters[i].ReturnType;
                    if (Parameters[i].ReturnType == Identities.Unknown)
                    {
                        _isFixedDataTypeCollectionMode = false;
                        break;
                    }
                }
                else
                {
                    if (Parameters[i].ReturnType != dataType)
                    {
                        _isFixedDataTypeCollectionMode = false;
                        break;
                    }
                }
            }

            _dataType = _isFixedDataTypeCollectionMode ? dataType : Identities.Number;
            _isDataTypeResolved = true;
        }

        /// <summary>
        /// Index 0 describes the numeric form and index 1 the fixed data type form; any other index
        /// gets the numeric text.
        /// </summary>
        public override int ParameterDescriptionCount => 2;

        public override string GetParameterDescriptionAt(int index)
        {
            switch(index)
            {
                case 0:
                    return $"{_functionName}(number1, [number2], ...)";
                case 1:
                    return $"{_functionName}(FixedDataTypeCollection1, [FixedDataTypeCollection2], ...)";
            }

            return $"{_functionName}(number1, [number2], ...)";
        }

        public override bool IsAggregator => true;

        public override string GetFunctionDescriptionAt(int index)
        {
            switch (index)
            {
                case 0:
                    return "Returns the minimum number.";
                case 1:
                    return "Returns the minimum value in a collection of a fixed data type.";
            }

            return "Returns the minimum number.";
        }

    }
}
