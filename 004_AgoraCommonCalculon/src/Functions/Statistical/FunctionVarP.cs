/*
 * Computes the population variance, the mean squared deviation dividing by n, over numbers from
 * scalar arguments and collection items. The public constructor parses an argument string. The
 * internal one takes a built list and turns on subtotal mode, in which scalars flagged
 * IgnoreHiddenValues are skipped. ToNumberValue gathers values and their sum and passes them to
 * GetVariance. ToValue returns null only when the empty flag survives that call.
 */
namespace Agora.Common.Calculon.Functions.Statistical
{
    using System;
    using System.Collections.Generic;

    internal class FunctionVarP : FunctionBase
    {
        private const string _functionName = "VARP";
        /// <summary>
        /// Written only by ToNumberValue and read by ToValue right after it; while it is set, the
        /// result is null.
        /// </summary>
        private bool _isNoNonEmptyCollectionsDetected;
        private bool _isSubtotalMode;

        internal FunctionVarP(List<Calculatable> parameters, ReferenceProviderList providers)
        {
            this.Parameters = parameters;
            this._isSubtotalMode = true;
            Validate(providers);
        }
		public FunctionVarP(string parameters, ReferenceProviderList providers)
        {
            this.ResolveParameters(parameters, providers);
            Validate(providers);
        }
        private void Validate(ReferenceProviderList providers) {
			// Only an empty argument list is rejected, so a single value is accepted and gives a
			// variance of 0.
			if (this.Parameters.Count == 0)
			{
				throw new InvalidFunctionParameterException(_functionName, "Requires 1 or more parameters");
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
			decimal result = this.ToNumberValue();
			if (_isNoNonEmptyCollectionsDetected)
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
			// The empty flag is set when the first collection met is empty. Any later collection
			// item or any numeric value clears it. If it stays set, ToValue returns null.
			for (int i = 0; i < this.Parameters.Count; i++)
			{
				if (this.Parameters[i].IsCollection)
				{
					// Capacity grows by the collection's reported size before its items are added.
					values.Capacity += this.Parameters[i].GetEnumeratorSize;
					enumerator = this.Parameters[i].GetEnumerator();
					// Once any collection has yielded an item, a later empty collection no longer
					// sets the flag.
					if (!containCollectionOffset && this.Parameters[i].GetEnumeratorSize == 0){
						this._isNoNonEmptyCollectionsDetected = true;
					}
					while (enumerator.MoveNext())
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
					// In subtotal mode this branch is not reached for scalars with
					// IgnoreHiddenValues set; otherwise scalars are read like collection items.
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
			// Clearing after the loop means a scalar number also cancels the null result, which
			// the loop itself never does.
			if (values.Count > 0)
			{
				this._isNoNonEmptyCollectionsDetected = false;
			}
			// With no numbers the result is 0, returned by ToValue unless the flag is set.
			if (values.Count == 0)
			{
				return 0.0m;
			}
			return GetVariance(values, sum);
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
            return "VARP(number1, [number2], ...)";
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
            return "Returns the variance on the entire number population.";
        }

		/// <summary>
		/// Values 2, 4, 6 have mean 4 and squared deviations summing to 8, so the result is 8 / 3 ≈
		/// 2.667. The squares pass through double, and no root is taken.
		/// </summary>
		public static decimal GetVariance(List<decimal> values, decimal sum)
		{
			decimal average = sum / values.Count;
			decimal sumDiff = 0;
			for (int i = 0; i < values.Count; i++)
			{
				sumDiff += (decimal) System.Math.Pow((double) (values[i] - average), 2d);
			}
			return sumDiff / values.Count;
		}

        #endregion	
	}
}
