/*
 * Tests whether the first operand is greater than the second for numbers, strings and dates.
 * Values are compared by their runtime types after evaluation. ParametersSet records a known
 * boolean operand on the providers when parameters are assigned. Other mismatches surface only
 * when ToBooleanValue runs.
 */
using System;

namespace Agora.Common.Calculon.Calculations.Boolean
{
	class CalculationGreaterThan : CalculationBase
	{
		private string _operatorName = ">";

		public CalculationGreaterThan(ReferenceProviderList providers)
			: base(2, Identities.Boolean, providers)
		{
		}

		public override string Display()
		{
			return Parameters[0].Display() + " " + _operatorName + " " + Parameters[1].Display();
		}

		public override object ToValue()
		{
			return this.ToBooleanValue();
		}

		public override bool ToBooleanValue()
		{
			object obj1 = Parameters[0].ToValue();
			object obj2 = Parameters[1].ToValue();
			// Both evaluated values must have the same runtime type; a decimal against a string
			// throws.
			if (obj1.GetType() != obj2.GetType())
				throw new InvalidOperatorExpressionException(_operatorName, "Both expressions must have the same data type");
			try
			{
				// Decimals compare numerically, and strings by CompareTo, which is
				// culture-sensitive, so "b" > "a" is true. Dates compare chronologically. Booleans
				// are rejected.
				if (obj1.GetType() == typeof(decimal))
					return (decimal)obj1 > (decimal)obj2;
				else if (obj1.GetType() == typeof(bool))
					throw new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: number, string, date");
				else if (obj1.GetType() == typeof(string))
					return ((string)obj1).CompareTo((string)obj2) > 0;
				else if (obj1.GetType() == typeof(System.DateTime))
					return ((DateTime)obj1) > ((DateTime)obj2);
				else
					throw new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: number, string, date");
			}
			catch
			{
				// Whatever is thrown inside the try block, including the unsupported-type errors,
				// is reported with this message.
				throw new InvalidOperatorExpressionException(_operatorName, "Both expressions must have the same data type");
			}
		}

		protected override void ParametersSet()
		{
			// Only a known Boolean type is flagged, and only on the providers' list; Unknown,
			// Number, String and Date pass to evaluation.
			switch (Parameters[0].ReturnType)
			{
				case Identities.Boolean:
					Providers.AddException(new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: number, string, date"));
					break;
				default:
					break;
			}

			switch (Parameters[1].ReturnType)
			{
				case Identities.Boolean:
					Providers.AddException(new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: number, string, date"));
					break;
				default:
					break;
			}
		}

	}
}
