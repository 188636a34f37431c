/*
 * Tests two operands for inequality by comparing their evaluated values by runtime type. Nothing
 * is checked when parameters are assigned, because the base ParametersSet does nothing. Both
 * values must share one of decimal, bool, string or DateTime.
 */
using System;

namespace Agora.Common.Calculon.Calculations.Boolean
{
	class CalculationNotEquals : CalculationBase
	{
		private string _operatorName = "<>";

		public CalculationNotEquals(ReferenceProviderList providers)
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
			// Values of different runtime types throw instead of counting as unequal; a decimal 1
			// against the string "1" is an error.
			if (obj1.GetType() != obj2.GetType())
				throw new InvalidOperatorExpressionException(_operatorName, "Both expressions must have the same data type");
			try
			{
				// String inequality uses !=, which is ordinal and case-sensitive, so "a" <> "A" is
				// true.
				if (obj1.GetType() == typeof(decimal))
					return (decimal)obj1 != (decimal)obj2;
				else if (obj1.GetType() == typeof(bool))
					return (bool)obj1 != (bool)obj2;
				else if (obj1.GetType() == typeof(string))
					return (string)obj1 != (string)obj2;
				else if (obj1.GetType() == typeof(System.DateTime))
					return ((DateTime)obj1) != ((DateTime)obj2);
				else
					throw new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: number, boolean, string, date");
			}
			catch
			{
				// Any exception raised in the try block is replaced with this same-type message.
				throw new InvalidOperatorExpressionException(_operatorName, "Both expressions must have the same data type");
			}
		}
	}
}
