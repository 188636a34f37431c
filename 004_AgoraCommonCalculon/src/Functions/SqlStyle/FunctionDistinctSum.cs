/*
 * Adds up the distinct numbers in one collection, counting each value once however often it
 * repeats. The constructor demands exactly one argument and records a problem if it is not a
 * numeric collection. ToValue walks the items, keeps a dictionary of values already added, and
 * returns the sum, or null when no number was found.
 */
namespace Agora.Common.Calculon.Functions.SqlStyle
{
    using System;
    using System.Collections.Generic;

    internal class FunctionDistinctSum : FunctionBase
    {
        private const string _functionName = "DISTINCTSUM";
        /// <summary>
        /// Values already added during the current ToValue call. It is rebuilt at the start of
        /// every call, so an earlier evaluation does not carry over.
        /// </summary>
        Dictionary<decimal, decimal> _resultNumber;

        //==================
        public
        //==================
        FunctionDistinctSum(string parameters, ReferenceProviderList providers)
        {
            this.ResolveParameters(parameters, providers);
            if (this.Parameters.Count != 1)
            {
                throw new InvalidFunctionParameterException(_functionName, "Requires 1 parameter");
            }
            // This check is only recorded on providers, so construction continues and ToValue
            // still checks each item's type itself.
            if ((this.Parameters[0].ReturnType != Identities.Number) || !this.Parameters[0].IsCollection)
            {
                providers.AddException(new InvalidFunctionParameterException(_functionName, "Only collections of numeric fixed data types are supported"));
            }
        }

        #region Methods

        //==================
        public override string
        //==================
		Display()
        {
            return this.DisplayFunction(_functionName);
        }

        //==================
        public override object
        //==================
        ToValue()
        {
            Identities identity;
            object unknownValue;
			decimal count = 0, sum = 0, val;
			// The dictionary is sized from the collection's reported size. The constructor
			// guarantees one argument, so this branch runs on every call.
			if (this.Parameters.Count != 0) {
				_resultNumber = new Dictionary<decimal, decimal>(this.Parameters [0].GetEnumeratorSize);
			}
            var parameter = this.Parameters[0];
            var enumerator = parameter.GetEnumerator();
            while (enumerator.MoveNext())
            {
                identity = enumerator.Current.ReturnType;
                switch (identity)
                {
                    case Identities.Number:
						val = enumerator.Current.ToNumberValue ();
                        // Decimal keys compare by value, so 2 and 2.0 are the same entry. Items 2,
                        // 3, 2, 5 add 2, 3 and 5 for a sum of 10.
                        if (_resultNumber.ContainsKey(val) == false) {
							_resultNumber.Add (val, val);
							sum += val;
							++count;
						}
                        break;
                    // An Unknown item is evaluated first and its ReturnType read again; if it is
                    // still not a number, that is a parameter error.
                    case Identities.Unknown:
                        unknownValue = enumerator.Current.ToValue();
                        switch (enumerator.Current.ReturnType)
                        {
                            case Identities.Number:
								val = (decimal) unknownValue;
								if (_resultNumber.ContainsKey(val) == false) 
								{
									_resultNumber.Add (val, val);
									sum += val;
									++count;
								}
                                break;
                            default:
                                throw new InvalidFunctionParameterException(_functionName, "All parameters must be numeric");
                        }
                        break;
                    default:
                        // Any item type other than Number or Unknown ends evaluation with a
                        // general exception.
                        throw new Exception("Internal error");
                }
            }
            // count is zero only when no item was added, so an empty collection yields null
            // instead of a zero sum.
            if (count == 0)
            {
                return null;
            }
            return sum;
        }

        #endregion

        #region Properties

        //==================
        public override Identities
        //==================
        ReturnType
        {
            get { return Identities.Number; }
        }

        //==================
        public override int 
        //==================
		ParameterDescriptionCount
        {
            get { return 1; }
        }

        //==================
        public override string
        //==================
		GetParameterDescriptionAt(int index)
        {
            return "DISTINCTSUM(NumericFixedDataTypeCollection)";
        }

        //==================
        public override bool
        //==================
		IsAggregator
        {
            get { return true; }
        }

        //==================
        public override string
        //==================
		GetFunctionDescriptionAt(int index)
        {
            return "Return the sum of distinct values in a numeric fixed type collection.";
        }

        #endregion
	}
}
