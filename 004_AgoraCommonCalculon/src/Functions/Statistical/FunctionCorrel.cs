/*
 * Computes the Pearson correlation coefficient of two equally sized numeric collections, pairing
 * values by position. ToNumberValue fills one list per collection. Wherever an item is not
 * numeric, it inserts a zero placeholder and records the position. It then removes every recorded
 * position from both lists and their running sums before calling GetCorrellationCoefficient.
 * ToValue turns the result into null when ToNumberValue has set the empty flag.
 */
namespace Agora.Common.Calculon.Functions.Statistical
{
    using System;
    using System.Collections.Generic;

    internal class FunctionCorrel : FunctionBase
    {
        private const string _functionName = "CORREL";
        /// <summary>
        /// Reset by ToNumberValue on every call and read by ToValue right after it.
        /// </summary>
        private bool _isEmptyCollectionDetected;

        public FunctionCorrel(string parameters, ReferenceProviderList providers)
        {
            this.ResolveParameters(parameters, providers);
            if (this.Parameters.Count != 2)
            {
                throw new InvalidFunctionParameterException(_functionName, "Requires 2 parameters");
            }
            for (int i = 0; i < this.Parameters.Count; i++)
            {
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
			if (this._isEmptyCollectionDetected)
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
			// Positions where either collection had a non-numeric item. It is shared by both
			// passes, so a gap in one list also removes that position from the other.
			var skipped = new HashSet<int>();
			int countX = this.Parameters[0].GetEnumeratorSize;
			int countY = this.Parameters[1].GetEnumeratorSize;
			this._isEmptyCollectionDetected = false;
			if ((countX == 0) || (countY == 0))
			{
				this._isEmptyCollectionDetected = true;
				return 0.0m;
			}
			// Sizes must match before any item is read, since positions pair the two lists.
			if (countX != countY)
			{
				throw new InvalidFunctionParameterException(_functionName, "Both references must contain the same number of values.");
			}
			// Parameter 0 fills the X list and parameter 1 fills the Y list. A position where either
			// item is non-numeric is dropped from both lists without an error.
			for (int i = 0; i < this.Parameters.Count; i++)
			{
				enumerator = this.Parameters[i].GetEnumerator();
				List<decimal> current = (i == 0) ? valuesX : valuesY;
				int position = 0;
				while (enumerator.MoveNext())
				{
					switch (enumerator.Current.ReturnType)
					{
						case Identities.Number:
							valueX = enumerator.Current.ToNumberValue();
							if (i == 0) {
								valuesX.Add(valueX);
								valX += valueX;
							} else
							{
								valuesY.Add(valueX);
								valY += valueX;
							}
							break;
						case Identities.Unknown:
							oValue = enumerator.Current.ToValue();
							switch (enumerator.Current.ReturnType)
							{
								case Identities.Number:
									valueY = (decimal) oValue;
									if (i == 0) {
										valuesX.Add (valueY);
										valX += valueY;
									} else 
									{
										valuesY.Add(valueY);
										valY += valueY;
									}
									break;
							}
							break;
					}
					// If this item appended nothing, the current list is still as long as the
					// item's index. A 0 placeholder then keeps one entry per position, so both
					// lists stay aligned.
					if (current.Count == position)
					{
						current.Add(0m);
						skipped.Add(position);
					}
					position++;
				}
			}
			// Walks backward so that RemoveAt does not shift indices still to be visited.
			// Subtracting from valX and valY keeps the sums matched to the remaining values, and a
			// placeholder subtracts 0.
			for (int k = valuesX.Count - 1; k >= 0; k--)
			{
				if (skipped.Contains(k))
				{
					valX -= valuesX[k];
					valY -= valuesY[k];
					valuesX.RemoveAt(k);
					valuesY.RemoveAt(k);
				}
			}
			return GetCorrellationCoefficient(valuesX, valX, valuesY, valY);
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
            return "CORREL(number1, [number2], ...)";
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
            return "Returns the correlation coefficient of two sets of numbers.";
        }

		/// <summary>
		/// Divides the sum of deviation products by the square root of the product of both sums of
		/// squared deviations. Pairs (1, 2), (2, 4), (3, 6) have means 2 and 4, a product sum of 4
		/// and squared sums of 2 and 8, giving 4 / √16 = 1. Squares and the root pass through
		/// double. An empty list, or one whose values are all equal, makes a divisor zero, and the
		/// decimal division throws DivideByZeroException.
		/// </summary>
		public static decimal GetCorrellationCoefficient(List<decimal> valuesX, decimal sumX, List<decimal> valuesY, decimal sumY)
		{
			decimal avgX = sumX / valuesX.Count;
			decimal avgY = sumY / valuesY.Count;
			decimal sumValue = 0;
			double sumDiffX2 = 0, sumDiffY2 = 0;
			for (int i = 0; i < valuesX.Count; i++) {
				sumValue += (valuesX[i] - avgX) * (valuesY[i] - avgY);
				sumDiffX2 += (double) System.Math.Pow ((double) (valuesX [i] - avgX), 2d);
				sumDiffY2 += (double)System.Math.Pow ((double) (valuesY [i] - avgY), 2d);
			}
			return (sumValue / (decimal) System.Math.Sqrt (sumDiffX2 * sumDiffY2));
		}

        #endregion	
    }
}
