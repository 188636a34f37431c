/*
 * Computes the population covariance of two equally sized numeric collections, pairing values by
 * position. ToValue calls ToNumberValue and turns its result into null when that call has set the
 * empty flag. ToNumberValue collects the numeric items of each collection and records, per
 * position, whether the item was numeric. It keeps only positions that are numeric in both
 * collections and passes those pairs and their sums to GetCovariance.
 */
namespace Agora.Common.Calculon.Functions.Statistical
{
    using System.Collections.Generic;

    internal class FunctionCoVar : FunctionBase
    {
        private const string _functionName = "COVAR";
        /// <summary>
        /// Reset by ToNumberValue on every call before any sizes are checked, and read by ToValue
        /// right afterwards.
        /// </summary>
        private bool _isEmptyCollectionDetected;

        public FunctionCoVar(string parameters, ReferenceProviderList providers)
        {
            this.ResolveParameters(parameters, providers);
            if (this.Parameters.Count != 2)
            {
                throw new InvalidFunctionParameterException(_functionName, "Requires 2 parameters");
            }
            for (int i = 0; i < this.Parameters.Count; i++)
            {
                // A non-collection argument is recorded as a problem on providers rather than
                // thrown.
                if (!this.Parameters[i].IsCollection)
                {
                    providers.AddException(new InvalidFunctionParameterException(_functionName, "Only multiple value references are supported (Parameter " + (i + 1) + ")"));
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
			decimal result = this.ToNumberValue();
			if (_isEmptyCollectionDetected)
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
			var valuesX = new List<decimal>(this.Parameters[0].GetEnumeratorSize);
			var valuesY = new List<decimal>( this.Parameters[1].GetEnumeratorSize);
			decimal valX = 0, valY = 0, valueX, valueY;
			IEnumerator<Calculatable> enumerator;
			object oValue;
			int countX = this.Parameters[0].GetEnumeratorSize;
			int countY = this.Parameters[1].GetEnumeratorSize;
			this._isEmptyCollectionDetected = false;
			// Either collection being empty gives 0 here and null from ToValue.
			if ((countX == 0) || (countY == 0))
			{
				this._isEmptyCollectionDetected = true;
				return 0.0m;
			}
			// Sizes are compared before any item is read, so a mismatch throws even if the extra
			// items would later prove non-numeric.
			if (countX != countY)
			{
				throw new InvalidFunctionParameterException(_functionName, "Both references must contain the same number of values.");
			}
			// Parameter 0 fills the X list and parameter 1 fills the Y list. Positions where either
			// item is non-numeric are dropped as a pair, without an error.
			var numericX = new List<bool>(countX);
			var numericY = new List<bool>(countY);
			for (int i = 0; i < this.Parameters.Count; i++)
			{
				enumerator = this.Parameters[i].GetEnumerator();
				while (enumerator.MoveNext())
				{
					// The list length before this item. Comparing it with the length afterwards
					// shows whether a number was appended, giving exactly one true or false flag
					// per position.
					int added = (i == 0) ? valuesX.Count : valuesY.Count;
					switch (enumerator.Current.ReturnType)
					{
						case Identities.Number:
							valueX = enumerator.Current.ToNumberValue();
							if (i == 0) {
								valuesX.Add (valueX);
								valX += valueX;
							} else {
								valuesY.Add (valueX);
								valY += valueX;
							}
							break;
						case Identities.Unknown:
							// An Unknown item is evaluated and its ReturnType read again. An item
							// that is still not a number is skipped without an error.
							oValue = enumerator.Current.ToValue();
							switch (enumerator.Current.ReturnType)
							{
								case Identities.Number:
									valueY = (decimal) oValue;
                                    if (i == 0)
                                    {
										valuesX.Add (valueY);
										valX += valueY;
									} else 
									{
										valuesY.Add (valueY);
										valY += valueY;
									}
									break;
							}
							break;
					}
					(i == 0 ? numericX : numericY).Add(((i == 0) ? valuesX.Count : valuesY.Count) > added);
				}
			}
			var pairedX = new List<decimal>(valuesX.Count);
			var pairedY = new List<decimal>(valuesY.Count);
			decimal sumX = 0, sumY = 0;
			// p walks positions, while ix and iy index the compact lists that hold only numeric
			// items, so each index advances only past its own numeric entries. X items 1, text, 3
			// with Y items 4, 5, 6 keep the pairs (1, 4) and (3, 6).
			for (int p = 0, ix = 0, iy = 0; p < numericX.Count && p < numericY.Count; p++)
			{
				if (numericX[p] && numericY[p])
				{
					pairedX.Add(valuesX[ix]);
					pairedY.Add(valuesY[iy]);
					sumX += valuesX[ix];
					sumY += valuesY[iy];
				}
				if (numericX[p]) ix++;
				if (numericY[p]) iy++;
			}
			// The sums passed on cover only the kept pairs, so the means match the lists.
			return GetCovariance(pairedX, sumX, pairedY, sumY);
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
            return "COVAR(number1, [number2], ...)";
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
            return "Returns the covariance of two sets of numbers.";
        }

		/// <summary>
		/// Divides by n, not n − 1. Pairs (1, 4) and (3, 6) have means 2 and 5 and deviation
		/// products 1 and 1, giving 2 / 2 = 1. With no pairs, Count is zero and the decimal
		/// division throws DivideByZeroException. valuesY is indexed by valuesX's positions, so it
		/// must be at least as long.
		/// </summary>
		public static decimal GetCovariance(List<decimal> valuesX, decimal sumX, List<decimal> valuesY, decimal sumY)
		{
			decimal avgX = sumX / valuesX.Count;
			decimal avgY = sumY / valuesY.Count;
			decimal sumValue = 0;
			for (int i = 0; i < valuesX.Count; i++) {
				sumValue += (valuesX[i] - avgX) * (valuesY[i] - avgY);
			}
			return sumValue / valuesX.Count;
		}

        #endregion
	}
}
