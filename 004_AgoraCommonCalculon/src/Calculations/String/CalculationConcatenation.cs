/*
 * Joins the text of two operands of any type, using the default ToString of each operand's value.
 * String is set as the fixed return type through the base constructor.
 */
using System;

namespace Agora.Common.Calculon.Calculations.String
{
	internal class CalculationConcatenation : CalculationBase
	{
		public CalculationConcatenation(ReferenceProviderList providers)
			:base(2, Identities.String, providers)
		{
		}

		public override string Display()
		{
			return Parameters[0].Display() + " " + _operatorName + " " + Parameters[1].Display();
		}

		private string _operatorName = "&";

		public override object ToValue()
		{
			return ToStringValue();
		}

		public override string ToStringValue()
		{
			// For example, "a" & 1 yields "a1".
			return Parameters[0].ToValue().ToString() + Parameters[1].ToValue().ToString();
		}
	}
}
