/*
 * Negates a single numeric operand. The base Parameters setter requires exactly one parameter and
 * then calls ParametersSet to record a known non-numeric operand on the providers. The type is
 * checked again on each evaluation.
 */
namespace Agora.Common.Calculon.Calculations.Arithmetic
{
	class CalculationNeg : CalculationBase
	{
		private string _operatorName = "Negate";

		public override string Display()
		{
			// The leading space is part of the output, so an operand displaying 5 gives " -5".
			return " -" + this.Parameters[0].Display();
		}

		public override object ToValue()
		{
			return this.ToNumberValue();
		}

		public CalculationNeg(ReferenceProviderList providers)
			: base(1, Identities.Number, providers)
		{

		}

		public override decimal ToNumberValue()
		{
			decimal value;
			// An Unknown-typed operand is evaluated first, and its ReturnType is re-read to
			// confirm a boxed decimal before unboxing.
			if (Parameters[0].ReturnType == Identities.Unknown)
			{
				object temp = Parameters[0].ToValue();
				if (Parameters[0].ReturnType != Identities.Number)
					throw new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: number");
				value = (decimal)temp;
			}
			else
			{
				// A known-typed operand is also required to be Number here before ToNumberValue is
				// called on it.
				if (Parameters[0].ReturnType != Identities.Number)
					throw new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: number");
				value = Parameters[0].ToNumberValue();
			}

			// An operand of 5 returns -5.
			return -value;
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
