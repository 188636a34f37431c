/*
 * Logical NOT of one boolean operand. The base setter requires exactly one parameter, and the base
 * ParametersSet does nothing, so the operand's type is checked only when ToBooleanValue runs.
 */
namespace Agora.Common.Calculon.Calculations.Boolean
{
	class CalculationNot : CalculationBase
	{
		private string _operatorName = "Not";

		public CalculationNot(ReferenceProviderList providers)
			: base(1, Identities.Boolean, providers)
		{
		}

		public override string Display()
		{
			// The leading space is part of the output: an operand displaying X gives " Not X".
			return " Not " + Parameters[0].Display();
		}

		public override object ToValue()
		{
			return this.ToBooleanValue();
		}

		public override bool ToBooleanValue()
		{
			bool value;
			// An Unknown-typed operand is evaluated, then its ReturnType must read Boolean before
			// the value is unboxed.
			if (Parameters[0].ReturnType == Identities.Unknown)
			{
				object temp = Parameters[0].ToValue();
				if (Parameters[0].ReturnType != Identities.Boolean)
					throw new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: boolean");
				value = (bool)temp;
			}
			else
			{
				// A known non-boolean type throws here on each evaluation.
				if (Parameters[0].ReturnType != Identities.Boolean)
					throw new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: boolean");
				value = Parameters[0].ToBooleanValue();
			}
			// Inverts the value, so true returns false.
			return !value;
		}

	}
}
