/*
 * Implements a VLOOKUP-style search. The constructor checks the parameter count and shapes.
 * ToValue walks the first column of the second parameter from top to bottom and compares each
 * non-empty cell with the first parameter through Compare. An equal cell ends the search at once.
 * Otherwise, unless the fourth parameter is FALSE, it remembers the last compared row below the
 * lookup value and returns from that row when a larger value or the end of the column is reached.
 * The result is read by moving across to the column given by the third parameter, and its type is
 * kept in _returnType for ReturnType.
 */
using System;
using System.Linq;

namespace Agora.Common.Calculon.Functions.LookupAndReference
{
    class FunctionVLookup : FunctionBase
    {
        string _functionName = "VLOOKUP";
        /// <summary>
        /// Stays Unknown until ToValue returns a found cell, and is then set from that cell's
        /// value, so ReturnType only means something after an evaluation has succeeded.
        /// </summary>
        Identities _returnType = Identities.Unknown;

        public FunctionVLookup(string parameters, ReferenceProviderList providers)
        {
            ResolveParameters(parameters, providers);

            // A wrong parameter count throws at once, while the shape and type checks below only
            // add exceptions to providers and let construction finish.
            if (Parameters.Count < 3 || Parameters.Count > 4)
                throw new InvalidFunctionParameterException(_functionName, "Requires at least 3 and at most 4 parameters");

            for (int i = 0; i < Parameters.Count; i++)
            {
                // The second parameter is the searched range and must be a collection; every other
                // parameter must be a single value.
                if (i == 1)     // param2
                {
                    if (!Parameters[i].IsCollection)
                        providers.AddException(new InvalidFunctionParameterException(_functionName, "Only multiple value references are supported (Parameter " + (i + 1).ToString() + ")"));
                }
                else
                {
                    if (Parameters[i].IsCollection)
                        providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported (Parameter " + (i + 1).ToString() + ")"));
                }

                // Unknown passes here because a parameter's type is only settled by evaluating it;
                // ToValue checks the type again at that point.
                if (i == 2 && !(Parameters[i].ReturnType == Identities.Number || Parameters[i].ReturnType == Identities.Unknown))
                    providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter " + (i + 1).ToString() + ")"));

                if (i == 3 && !(Parameters[i].ReturnType == Identities.Boolean || Parameters[i].ReturnType == Identities.Unknown))
                    providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: boolean (Parameter " + (i + 1).ToString() + ")"));
            }
        }

        public override string Display()
        {
            return DisplayFunction(_functionName);
        }
        public override object ToValue()
        {
            object paramValue;
            object lookupValue;
            Identities lookupValueType = Identities.Unknown;

            decimal returnIndex = 0.0M;
            bool useApproximateMatch = false;

            object currentValue;
            // Holds the result of the last compared row; -9 equals neither -1 nor 1, so a first
            // row above the lookup value cannot pick an earlier row.
            int comparisonResultPrev = -9;
            int comparisonResult;
            // rows moved down since the row that set comparisonResultPrev
            int stepsBack = 0;

            // get find value
            lookupValue = Parameters[0].ToValue();
            // The lookup value's type decides how Compare treats each row. A second parameter with
            // no cells returns double.NaN before the other parameters are read, leaving
            // _returnType unchanged.
            lookupValueType = Factory.ConvertDataTypeToIdentities(lookupValue);

            // nothing to search in an empty reference
            if (Parameters[1].GetEnumeratorSize == 0)
                return double.NaN;

            // get return index
            switch (Parameters[2].ReturnType)
            {
                case Identities.Number:
                    returnIndex = Parameters[2].ToNumberValue();
                    break;
                case Identities.Unknown:
                    paramValue = Parameters[2].ToValue();
                    // An Unknown parameter is evaluated first and its ReturnType read again
                    // afterwards; if it still is not a number, the call throws.
                    if (Parameters[2].ReturnType == Identities.Number)
                        returnIndex = (decimal)paramValue;
                    else
                        throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 3)");
                    break;
                default:
                    throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 3)");
            }

            // get useApproximateIndex flag
            if (Parameters.Count == 4)
            {
                switch (Parameters[3].ReturnType)
                {
                    case Identities.Boolean:
                        // The flag holds the negation of the fourth parameter. TRUE or an omitted
                        // parameter leaves it false, which turns on the nearest-lower-row search
                        // below; FALSE sets it, so only an equal row can be returned.
                        useApproximateMatch = !Parameters[3].ToBooleanValue();
                        break;
                    case Identities.Unknown:
                        paramValue = Parameters[3].ToValue();
                        if (Parameters[3].ReturnType == Identities.Boolean)
                            useApproximateMatch = !(bool)paramValue;
                        else
                            throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: boolean (Parameter 4)");
                        break;
                    default:
                        throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 4)");
                }
            }

            // find the match
            IEnumeratorCalculon<Calculatable> enumerator = Parameters[1].GetEnumerator();
            // Each step moves one row down the first column; MoveDown returns false once it passes
            // the last row, which ends the loop.
            while (enumerator.MoveDown(1))
            {
                // Counted before the empty-cell check, so skipped empty rows are part of the
                // distance back to the last compared row, and they do not change
                // comparisonResultPrev.
                stepsBack++;
                if (((CalculationReference)enumerator.Current).IsEmpty)
                    continue;

                currentValue = enumerator.Current.ToValue();
                comparisonResult = Compare(currentValue, lookupValue, lookupValueType);

                if (comparisonResult == 0)
                {
                    // MoveAcross counts from the first column, so a column index of 1 stays put
                    // and 3 moves two columns right; the int cast truncates a fractional index.
                    if (!enumerator.MoveAcross((int)returnIndex - 1))
                        throw new InvalidFunctionParameterException(_functionName, "Value is outside allowed bounds (Parameter 3)");

                    paramValue = enumerator.Current.ToValue();
                    _returnType = Factory.ConvertDataTypeToIdentities(paramValue);

                    return paramValue;
                }
                else // approximate check
                {
                    if (!useApproximateMatch)
                    {
                        // A row comparing as 1 right after one comparing as -1 means the lookup
                        // value falls between them in a sorted column. Example with rows 10, 20,
                        // 30 and lookup 25: row 20 sets the previous result to -1 and stepsBack to
                        // 0, then row 30 raises stepsBack to 1 and compares as 1, so MoveDown(-1)
                        // returns to row 20.
                        if (comparisonResult == 1 && comparisonResultPrev == -1)
                        {
                            if (!enumerator.MoveDown(-stepsBack))
                                throw new InvalidFunctionParameterException(_functionName, "Internal error");

                            if (!enumerator.MoveAcross((int)returnIndex - 1))
                                throw new InvalidFunctionParameterException(_functionName, "Value is outside allowed bounds (Parameter 3)");

                            paramValue = enumerator.Current.ToValue();
                            _returnType = Factory.ConvertDataTypeToIdentities(paramValue);

                            return paramValue;
                        }

                        // Any non-equal result, including 2 for a row of another type, replaces
                        // the previous result and restarts the step count from this row.
                        comparisonResultPrev = comparisonResult;
                        stepsBack = 0;
                    }
                }

            }


            // Every comparable row was smaller than the lookup value, so the last one is taken.
            // The enumerator is past the end at this point, so it steps back to that row first.
            if (!useApproximateMatch && comparisonResultPrev == -1)
            {
                // Example with rows 10, 20, 30 and lookup 35: row 30 leaves stepsBack at 0, the
                // failed MoveDown ends the loop, and MoveDown(-1) lands on row 30. Each trailing
                // empty row adds one more step back.
                if (!enumerator.MoveDown(-(stepsBack + 1)))
                    throw new InvalidFunctionParameterException(_functionName, "Internal error");

                if (!enumerator.MoveAcross((int)returnIndex - 1))
                    throw new InvalidFunctionParameterException(_functionName, "Value is outside allowed bounds (Parameter 3)");

                paramValue = enumerator.Current.ToValue();
                _returnType = Factory.ConvertDataTypeToIdentities(paramValue);

                return paramValue;
            }

            // Reached when nothing was returned, for example when every compared row is above the
            // lookup value, or with exact matching when no row is equal.
            throw new FunctionHasNotApplicableException(_functionName);
        }

        /// <summary>
        /// Returns 0 for equal values and 2 when the row's type differs from the lookup type.
        /// Otherwise it returns the type's own comparison, negative when the row value sorts first;
        /// strings ignore case, and for booleans true against false gives 1 and false against true
        /// gives -1.
        /// </summary>
        int Compare(object currentValue, object valueToFind, Identities valueToFindType)
        {
            Identities currentDataType = Factory.ConvertDataTypeToIdentities(currentValue);

            // skip empty cells and the ones of wrong type
            if (valueToFindType != currentDataType)
                return 2;

            switch (currentDataType)
            {
                case Identities.String:
                    return string.Compare(currentValue.ToString(), valueToFind.ToString(), true /*ignore case*/);
                case Identities.Date:
                    return DateTime.Compare((DateTime)currentValue, (DateTime)valueToFind);
                case Identities.Boolean:
                    bool findBool;
                    findBool = (bool)currentValue;
                    if (findBool == true)
                        if (findBool == (bool)valueToFind)
                            return 0;
                        else
                            return 1;
                    else
                        if (findBool == (bool)valueToFind)
                            return 0;
                        else
                            return -1;
                case Identities.Number:
                    return Decimal.Compare((decimal)currentValue, (decimal)valueToFind);

                // Reached when both types match but have no case here, that is any type other than
                // string, date, boolean or number.
                default:
                    throw new InvalidFunctionParameterException(_functionName, "Internal error");
            }
        }

        public override Identities ReturnType
        {
            get
            {
                return _returnType;
            }
        }

        public override int ParameterDescriptionCount => 1;

        public override string GetParameterDescriptionAt(int index)
        {
            return $"{_functionName}(stringToFind, referenceToSearch, resultColumnIndex, [useApproximateMatches])";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return
                "Finds stringToFind in the first column of referenceToSearch and returns the value on that row in column resultColumnIndex.\n" +
                "For approximate matches, the closest match in the (sorted) first column is used to determine the result.";
        }

        public override bool IsAggregator => true;
    }
}
