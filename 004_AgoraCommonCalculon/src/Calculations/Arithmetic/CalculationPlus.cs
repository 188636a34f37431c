/*
 * Unary plus: returns its single numeric operand unchanged. Exactly one parameter is required by
 * the base Parameters setter, and ParametersSet then records known non-numeric types on the
 * providers. The operand's type is checked again on each evaluation.
 */
using System;

namespace Agora.Common.Calculon.Calculations.Arithmetic
{
	class CalculationPlus : CalculationBase
	{
		private string _operatorName = "Positive";

		public CalculationPlus(ReferenceProviderList providers)
			: base(1, Identities.Number, providers)
		{

		}

		public override string Display()
		{
			// No sign is shown; the display is just the operand's own display.
			return this.Parameters[0].Display();
		}

		public override object ToValue()
		{
			return this.ToNumberValue();
		}

		public override decimal ToNumberValue()
		{
			decimal value;
			// For an Unknown-typed operand, the value is fetched, then ReturnType must read Number
			// before the decimal unboxing.
			if (this.Parameters[0].ReturnType == Identities.Unknown)
			{
				object temp = Parameters[0].ToValue();
				if (Parameters[0].ReturnType != Identities.Number)
					throw new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: number");
				value = (decimal)temp;
			}
			else
			{
				// A known type other than Number throws here, not at assignment.
				if (Parameters[0].ReturnType != Identities.Number)
					throw new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: number");
				value = Parameters[0].ToNumberValue();
			}
			// The operand's value is passed through unchanged; 5 stays 5.
			return value;
		}

		protected override void ParametersSet()
		{
			switch (Parameters[0].ReturnType)
			{
				case Identities.String:
				case Identities.Boolean:
				case Identities.Date:
					this.Providers.AddException(new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: number"));
					break;
				default:
					break;
			}
		}

	}
}
