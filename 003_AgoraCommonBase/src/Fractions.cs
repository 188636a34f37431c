using System;

namespace Agora.Common.Base
{
    public class Fractions
    {
        /// <summary>
        /// The loop searches denominators n from 0 to maxDenominator and rounds value*n to get
        /// the numerator. bestD holds that numerator and bestN holds n, which is why they are
        /// passed to Fraction in that order.
        /// </summary>
        public static Fraction ToBestFraction(double value, long maxDenominator)
        {
            // The starting error is the largest double, so the first valid candidate always wins.
            // A value of zero or less is therefore matched like any other value.
            double error = double.MaxValue;
            double estimate;

            long bestN = 0;
            long bestD = 0;

            double valueFactor;

            long numerator;
            long n;
            long denominator;

					long maxNumerator = maxDenominator;

            for (n = 0; n <= maxNumerator; n++)
            {
                numerator = n;
                valueFactor = System.Math.Round( (value * numerator),0);
                denominator = (long)valueFactor;
                // estimate this as a double
                estimate = denominator / (double)numerator;
                if (Math.Abs(estimate - value) < error)
                {
                    bestN = numerator;
                    bestD = denominator;
                    // An exact match stops the search, so the lowest exact denominator is kept.
                    if (estimate == value)
                    {
                        break;
                    }
                    error = Math.Abs(estimate - value); // Tightest match  yet
                }
            }
            return new Fraction(bestD, bestN);
        }

        public static Fraction ToFraction(double value, long denomintaor)
        {
            long denominator = denomintaor;
            // The result is not reduced; for example 0.5 with a denominator of 8 gives 4/8.
            double valueFactor = System.Math.Round(value * denominator, 0);
            long numerator = (long)valueFactor;
            return new Fraction(numerator, denominator);
        }
        
    }

    public class Fraction
    {
        public long Denominator = 0;
        public long Numerator = 0;

        public Fraction(long numerator, long denominator)
        {
            this.Denominator = denominator;
            this.Numerator = numerator;
        }

        public override string ToString()
        {
            return Numerator + "/" + Denominator;
        }

        public bool IsGreaterThanOne
        {
            get { return this.Numerator > this.Denominator; }
        }

        public bool IsZero
        {
            get { return this.Numerator == 0; }
        }

        public bool IsDivByZero
        {
            get { return this.Denominator == 0; }
        }

    }
}
