/*
 * Tests whether the first operand is greater than or equal to the second for numbers, strings and
 * dates. Both values are evaluated and compared according to their shared runtime type. When
 * parameters are assigned, ParametersSet records known boolean operands on the providers. Other
 * type problems throw at evaluation.
 */
using System;

namespace Agora.Common.Calculon.Calculations.Boolean
{
	class CalculationGreaterThanOrEqualTo : CalculationBase
	{
		private string _operatorName = ">=";

		public CalculationGreaterThanOrEqualTo(ReferenceProviderList providers)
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
			// The two evaluated values need identical runtime types; otherwise the comparison
			// throws rather than returning false.
			if (obj1.GetType() != obj2.GetType())
				throw new InvalidOperatorExpressionException(_operatorName, "Both expressions must have the same data type");
			try
			{
				// Equal values return true, so 3 >= 3 holds. Strings use culture-sensitive
				// CompareTo >= 0, dates compare chronologically, and booleans are refused.
				if (obj1.GetType() == typeof(decimal))
					return (decimal)obj1 >= (decimal)obj2;
				else if (obj1.GetType() == typeof(bool))
					throw new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: number, string, date");
				else if (obj1.GetType() == typeof(string))
					return ((string)obj1).CompareTo((string)obj2) >= 0;
				else if (obj1.GetType() == typeof(System.DateTime))
					return ((DateTime)obj1) >= ((DateTime)obj2);
				else
					throw new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: number, string, date");
			}
			catch
			{
				// Any failure inside the try block, including the refusals above, is rethrown with
				// the same-type message.
				throw new InvalidOperatorExpressionException(_operatorName, "Both expressions must have the same data type");
			}
		}

		protected override void ParametersSet()
		{
			// A known Boolean operand is added to the providers' exceptions; every other known
			// type and Unknown are left to evaluation.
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
