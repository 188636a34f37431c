/*
 * Implements the HLOOKUP spreadsheet function: it scans the first row of a range for a value and
 * returns the cell in the same column but a chosen row further down. The constructor checks the
 * number and kinds of arguments. ToValue evaluates the arguments and walks the range with the
 * enumerator's MoveAcross and MoveDown, while Compare ranks each first-row cell against the sought
 * value. Matching is approximate when the fourth argument is missing or true, and exact when it is
 * false. ToValue records the type of each value it returns in _returnType, which ReturnType then
 * exposes.
 */
using System;
using System.Linq;

namespace Agora.Common.Calculon.Functions.LookupAndReference
{
    class FunctionHLookup : FunctionBase
    {
        string _functionName = "HLOOKUP";
        /// <summary>
        /// Starts as Unknown and is overwritten with the type of every value ToValue returns, so
        /// ReturnType reports the last successful lookup.
        /// </summary>
        Identities _returnType = Identities.Unknown;

        /// <summary>
        /// A wrong argument count throws at once, while a wrong kind or type is only added to
        /// providers, so construction still completes.
        /// </summary>
        public FunctionHLookup(string parameters, ReferenceProviderList providers)
        {
            ResolveParameters(parameters, providers);

            if (this.Parameters.Count < 3 || this.Parameters.Count > 4)
                throw new InvalidFunctionParameterException(_functionName, "Requires at least 3 and at most 4 parameters");

            for (int i = 0; i < this.Parameters.Count; i++)
            {
                // Only the second argument, the searched range, must be a collection; the sought
                // value, row index and match flag must each be single values.
                if (i == 1)
                {
                    if (!this.Parameters[i].IsCollection)
                        providers.AddException(new InvalidFunctionParameterException(_functionName, "Only multiple value references are supported (Parameter " + (i + 1) + ")"));
                }
                else
                {
                    if (this.Parameters[i].IsCollection)
                        providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported (Parameter " + (i + 1) + ")"));
                }

                // The row index must be a number and the match flag a boolean, but Unknown is let
                // through for both because their types may only be settled when they are
                // evaluated.
                if (i == 2 && this.Parameters[i].ReturnType != Identities.Number && this.Parameters[i].ReturnType != Identities.Unknown)
                    providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter " + (i + 1) + ")"));

                if (i == 3 && this.Parameters[i].ReturnType != Identities.Boolean && this.Parameters[i].ReturnType != Identities.Unknown)
                    providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: boolean (Parameter " + (i + 1) + ")"));
            }
        }

        public override string Display()
        {
            return DisplayFunction(_functionName);
        }

        public override object ToValue()
        {
            Identities valueToFindType = Identities.Unknown;
            decimal resultRow = 0.0m;
            bool isExactMatch = false;
            // -9 marks that no cell has been compared yet; it differs from -1, 0, 1 and 2, so a
            // larger first cell cannot trigger the approximate return.
            int lastMatch = -9;
            object d;

            object valueToFind = Parameters[0].ToValue();
            // The type of the sought value is fixed here, and Compare treats any first-row cell of
            // another type as not comparable.
            valueToFindType = Factory.ConvertDataTypeToIdentities(valueToFind);

            // An empty range gives Double.NaN rather than an error.
            if (Parameters[1].GetEnumeratorSize == 0)
                return Double.NaN;

            // resultRow counts from 1, where 1 is the first row itself. An Unknown argument is
            // evaluated and its ReturnType is read again, and anything but a number throws.
            switch (Parameters[2].ReturnType)
            {
                case Identities.Number:
                    resultRow = Parameters[2].ToNumberValue();
                    break;
                case Identities.Unknown:
                    d = Parameters[2].ToValue();
                    if (Parameters[2].ReturnType == Identities.Number)
                        resultRow = (decimal)d;
                    else
                        throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 3)");
                    break;
                default:
                    throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 3)");
            }

            if (Parameters.Count == 4)
            {
                switch (Parameters[3].ReturnType)
                {
                    case Identities.Boolean:
                        // The flag is inverted: a fourth argument of FALSE makes the lookup exact
                        // and TRUE keeps it approximate. With only three arguments isExactMatch
                        // stays false, so approximate is the default.
                        isExactMatch = !Parameters[3].ToBooleanValue();
                        break;
                    case Identities.Unknown:
                        d = Parameters[3].ToValue();
                        if (Parameters[3].ReturnType == Identities.Boolean)
                            isExactMatch = !(bool) d;
                        else
                            throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: boolean (Parameter 4)");
                        break;
                    default:
                        throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: boolean (Parameter 4)");
                }
            }

            // currentRowIndex holds the zero-based column offset of the current first-row cell,
            // and lastMatchColumn holds the offset of the last compared cell.
            IEnumeratorCalculon<Calculatable> reference = Parameters[1].GetEnumerator();
            int currentRowIndex = -1;
            int lastMatchColumn = -1;

            // The scan steps one cell to the right each time and ends when MoveAcross reports it
            // cannot move.
            while (reference.MoveAcross(1))
            {
                // The offset is counted before the empty check, so empty cells still take up a
                // column and later offsets stay aligned with the range.
                currentRowIndex++;

                // Empty cells are skipped without being compared, so they neither match nor change
                // lastMatch.
                if (!(reference.Current as CalculationReference).IsEmpty)
                {
                    object currentValue = reference.Current.ToValue();
                    // Compare gives 0 on equality, a negative value when the cell is smaller, a
                    // positive one when it is larger, and 2 when the types differ.
                    int comparisonResult = Compare(currentValue, valueToFind, valueToFindType);
                    
                    if (comparisonResult == 0)
                    {
                        // From the first row the enumerator moves down resultRow - 1 rows, so a
                        // resultRow of 3 moves down 2. The cast truncates a fractional row, so 2.9
                        // acts as 2. A row the range cannot reach throws. Then it moves across by
                        // the matched column's offset to reach the result cell.
                        if (!reference.MoveDown((int) resultRow - 1))
                            throw new InvalidFunctionParameterException(_functionName, "Value is outside allowed bounds (Parameter 3)");

                        reference.MoveAcross(currentRowIndex);
                        
                        d = reference.Current.ToValue();
                        // The type of the found value is recorded before returning so that
                        // ReturnType can report it.
                        _returnType = Factory.ConvertDataTypeToIdentities(d);
                        return d;
                    }
                    else if (!isExactMatch)
                    {
                        // Approximate match: the first cell larger than the value, right after a
                        // smaller one, means the last compared column holds the closest lower value.
                        // Example: row 10, 20, 30 and value 25 gives the column of 20.
                        if(comparisonResult == 1 && lastMatch == -1)
                        {
                            // A row index past the range throws here too, before the move to the
                            // closest lower column.
                            if (!reference.MoveDown((int)resultRow - 1))
                                throw new InvalidFunctionParameterException(_functionName, "Value is outside allowed bounds (Parameter 3)");

                            // The last compared column is used because the current cell already exceeds
                            // the value.
                            reference.MoveAcross(lastMatchColumn);

                            d = reference.Current.ToValue();
                            _returnType = Factory.ConvertDataTypeToIdentities(d);
                            return d;
                        }
                        else
                        {
                            // Any other result is remembered, including 2 for a cell of another
                            // type, or 1 for a larger cell with no smaller one just before it.
                            // Example: with row 10, 20, 30 and value 5, the first cell records 1,
                            // so nothing returns in the loop and the call ends with
                            // FunctionHasNotApplicableException.
                            lastMatch = comparisonResult;
                            lastMatchColumn = currentRowIndex;
                        }
                    }
                }
            }

            // Every compared cell was smaller, so the last compared column is the closest
            // lower match.
            if (!isExactMatch && lastMatch == -1)
            {
                // As in the loop, the enumerator moves down to the result row and then across to
                // lastMatchColumn.
                if (!reference.MoveDown((int)resultRow - 1))
                    throw new InvalidFunctionParameterException(_functionName, "Value is outside allowed bounds (Parameter 3)");

                reference.MoveAcross(lastMatchColumn);

                d = reference.Current.ToValue();
                _returnType = Factory.ConvertDataTypeToIdentities(d);
                return d;
            }

            // Reached when an exact lookup finds no equal cell, or when an approximate one ends
            // with a last comparison other than -1, such as when every compared cell is larger, of
            // another type or empty.
            throw new FunctionHasNotApplicableException(_functionName);
        }

        //Compares current value (that is current row) with value. Return -1 when value is bigger, 0 for equal and 1 when value is lower
        //for approximate match results.
        private int Compare(object currentValue, object valueToFind, Identities valueToFindType)
        {
            // Both values are classified by Factory.ConvertDataTypeToIdentities. A type mismatch
            // returns 2, which never equals 0 and is not the 1 the approximate branch looks for.
            Identities currentValueType = Factory.ConvertDataTypeToIdentities(currentValue);

            if(valueToFindType != currentValueType)
                return 2;

            switch (currentValueType)
            {
                case Identities.String:
                    // Text is compared ignoring case under the current culture, so a cell holding
                    // "abc" equals a sought "ABC".
                    return String.Compare(currentValue.ToString(), valueToFind.ToString(), true);
                case Identities.Date:
                    return DateTime.Compare((DateTime) currentValue, (DateTime) valueToFind);
                // Booleans rank false below true: a true cell against a sought false gives 1, and
                // a false cell against a sought true gives -1.
                case Identities.Boolean:
                    bool isTrue = (bool) currentValue;
                    if (isTrue)
                        return isTrue == (bool)valueToFind ? 0 : 1;
                    else
                        return isTrue == (bool)valueToFind ? 0 : -1;
                case Identities.Number:
                    return decimal.Compare((decimal) currentValue, (decimal) valueToFind);
                default:
                    // Any shared type other than text, date, boolean or number reaches this error.
                    throw new InvalidFunctionParameterException(_functionName, "Internal error");
            }

        }

        // This is overridden as the result type of HLOOKUP is unknown and cannot be defined
        public override Identities ReturnType
        {
            // Stays Unknown until ToValue has returned a value.
            get { return _returnType; }
        }

        public override int ParameterDescriptionCount
        {
            // Only one signature is described, so GetParameterDescriptionAt ignores its index.
            get { return 1; }
        }
 
        public override string GetParameterDescriptionAt(int index)
        {
            return _functionName + "(stringToFind, referenceToSearch, resultRowIndex, [useApproximateMatches])";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Finds stringToFind in the first row of referenceToSearch and returns the value on that column in row resultRowIndex.\n" +
                "For approximate matches, the closest match in the (sorted) first row is used to determine the result.";
        }

        public override bool IsAggregator
        {
            get { return true; }
        }

    }
}
