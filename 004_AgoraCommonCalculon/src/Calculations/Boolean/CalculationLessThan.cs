/*
 * Tests whether the first operand is less than the second for numbers, strings and dates. Both
 * parameters are evaluated, and the comparison is chosen by their shared runtime type.
 * ParametersSet, run after the base setter has checked for exactly two parameters, flags known
 * boolean operands on the providers.
 */
using System;

namespace Agora.Common.Calculon.Calculations.Boolean
{
	class CalculationLessThan : CalculationBase
	{
		private string _operatorName = "<";

		public CalculationLessThan(ReferenceProviderList providers)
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
			// Mismatched runtime types, such as a date against a decimal, throw rather than
			// compare.
			if (obj1.GetType() != obj2.GetType())
				throw new InvalidOperatorExpressionException(_operatorName, "Both expressions must have the same data type");
			try
			{
				// Numbers compare numerically, so 2 < 3 is true. Strings use culture-sensitive
				// CompareTo < 0, so "a" < "b" is true. Dates compare chronologically, and booleans
				// throw.
				if (obj1.GetType() == typeof(decimal))
					return (decimal)obj1 < (decimal)obj2;
				else if (obj1.GetType() == typeof(bool))
					throw new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: number, string, date");
				else if (obj1.GetType() == typeof(string))
					return ((string)obj1).CompareTo((string)obj2) < 0;
				else if (obj1.GetType() == typeof(System.DateTime))
					return ((DateTime)obj1) < ((DateTime)obj2);
				else
					throw new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: number, string, date");
			}
			catch
			{
				// Every exception from the try block surfaces with this message, whatever its own
				// text was.
				throw new InvalidOperatorExpressionException(_operatorName, "Both expressions must have the same data type");
			}
		}

		protected override void ParametersSet()
		{
			// Only a known Boolean type is recorded, and it is not thrown; other types and Unknown
			// are checked at evaluation.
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
