/*
 * Computes the sample standard deviation, dividing by n − 1, over numbers drawn from scalar
 * arguments and collection items. One constructor parses an argument string. The internal one
 * takes an already built list and turns on subtotal mode, where scalars flagged IgnoreHiddenValues
 * are left out and a lone empty collection yields null. Validate runs from both constructors, and
 * ToValue checks its flags around ToNumberValue. ToNumberValue gathers values and their sum for
 * GetStandardDeviation.
 */
namespace Agora.Common.Calculon.Functions.Statistical
{
    using System;
    using System.Collections.Generic;

    internal class FunctionStDev : FunctionBase
    {
        private const string _functionName = "STDEV";
        /// <summary>
        /// Set when the first collection met is empty and cleared by any collection item; while it
        /// is set, ToValue returns null. Scalar numbers do not clear it.
        /// </summary>
        private bool _isNoNonEmptyCollectionsDetected;
        /// <summary>
        /// Set only by Validate, in subtotal mode, for a single empty collection; ToValue then
        /// returns null without evaluating anything.
        /// </summary>
        private bool _isCtorError;
        private bool _isSubtotalMode;

        internal FunctionStDev(List<Calculatable> parameters, ReferenceProviderList providers)
        {
            this.Parameters = parameters;
            this._isSubtotalMode = true;
            Validate(providers);
        }
		public FunctionStDev(string parameters, ReferenceProviderList providers)
        {
            this.ResolveParameters(parameters, providers);
            Validate(providers);
        }
        private void Validate(ReferenceProviderList providers) {
            bool haveException = false;

            // Fewer than two arguments are accepted only as one collection reporting more than one
            // item. No arguments, a lone scalar, or a one-item collection all throw. The subtotal
            // empty check comes first, so that case is marked instead of thrown.
            if (this.Parameters.Count < 2)
            {
                haveException = true;
                if (this.Parameters.Count == 1 && this.Parameters[0].IsCollection)
                {
                    if (this._isSubtotalMode && this.Parameters[0].GetEnumeratorSize == 0)
                    {
                        this._isCtorError = true;
                        return;
                    }
                    else if (this.Parameters[0].GetEnumeratorSize > 1)
                    {
                        haveException = false;
                    }
                }
                if(haveException){
                    throw new InvalidFunctionParameterException(_functionName, "Requires 2 or more parameters");
                }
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
			if (this._isCtorError) {
				return null;
			}
			decimal result = this.ToNumberValue();
			if (this._isNoNonEmptyCollectionsDetected)
			{
				return null;
			}
			return result;
        }
		//==================
		public override decimal
		//==================
			ToNumberValue()
		{
			var values = new List<decimal>(this.Parameters.Count);
			decimal value, sum = 0;
			IEnumerator<Calculatable> enumerator;
			object oValue;
			bool containCollectionOffset = false;
			for (int i = 0; i < this.Parameters.Count; i++)
			{
				if (this.Parameters[i].IsCollection)
				{
					// Capacity grows by the collection's reported size before its items are added.
					values.Capacity += this.Parameters[i].GetEnumeratorSize;
					enumerator = this.Parameters[i].GetEnumerator();
					// containCollectionOffset turns true once any collection yields an item, so an
					// empty collection met after that does not set the flag.
					if (!containCollectionOffset && this.Parameters[i].GetEnumeratorSize == 0){
						this._isNoNonEmptyCollectionsDetected = true;
					}
					while(enumerator.MoveNext())
					{
						containCollectionOffset = true;
						this._isNoNonEmptyCollectionsDetected = false;
						// Items that are not numbers, even after Unknown is evaluated, are skipped
						// without an error.
						switch (enumerator.Current.ReturnType)
						{
						case Identities.Number:
							value = enumerator.Current.ToNumberValue();
							values.Add(value);
							sum += value;
							break;
						case Identities.Unknown:
							oValue = enumerator.Current.ToValue();
							switch (enumerator.Current.ReturnType)
							{
							case Identities.Number:
								value = (decimal) oValue;
								values.Add(value);
								sum += value;
								break;
							}
							break;
						}
					}
				}
				else if (!this._isSubtotalMode || !this.Parameters [i].IgnoreHiddenValues) 
				{
					// Scalars are read the same way as collection items. In subtotal mode this
					// branch is not reached for scalars with IgnoreHiddenValues set.
					switch (this.Parameters [i].ReturnType) {
					case Identities.Number:
						value = this.Parameters [i].ToNumberValue ();
						values.Add (value);
						sum += value;
						break;
					case Identities.Unknown:
						oValue = this.Parameters [i].ToValue();
						switch (this.Parameters[i].ReturnType)
						{
						case Identities.Number:
							value = (decimal) oValue;
							values.Add(value);
							sum += value;
							break;
						}
						break;
					}
				}
			}
			// With no numbers at all the result is 0, and ToValue returns it unless a flag is set.
			if (values.Count == 0)
			{
				return 0.0m;
			}
			return GetStandardDeviation(values, sum);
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
        public override string
        //==================
        GetParameterDescriptionAt(int index)
        {
            return "STDEV(number1, [number2], ...)";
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
            return "Returns the standard deviation on a number sample.";
        }

		/// <summary>
		/// Values 2, 4, 6 have mean 4 and squared deviations summing to 8, giving √(8 / 2) = 2.
		/// With a single value, Count − 1 is zero and the decimal division throws
		/// DivideByZeroException. Squares and the root pass through double.
		/// </summary>
		public static decimal GetStandardDeviation(List<decimal> values, decimal sum)
		{
			decimal average = sum / values.Count;
			decimal sumDiff = 0;
			for (int i = 0; i < values.Count; i++)
			{
				sumDiff += (decimal) System.Math.Pow((double) (values[i] - average), 2d);
			}
			return (decimal) System.Math.Sqrt((double) (sumDiff / (values.Count - 1)));
		}

        #endregion	
    }
}
