/*
 * Logical AND of two boolean operands, returning a boolean. The base Parameters setter requires
 * exactly two operands and then calls ParametersSet to record known non-boolean types on the
 * providers. Unknown-typed operands are evaluated, re-checked and unboxed as bool inside
 * ToBooleanValue.
 */
using System;

namespace Agora.Common.Calculon.Calculations.Boolean
{
	class CalculationAnd : CalculationBase
	{
		private string _operatorName = "And";
		
		public CalculationAnd(ReferenceProviderList providers)
			: base(2, Identities.Boolean, providers)
		{

		}
		
		public override string Display()
		{
			return Parameters[0].Display() + " And " + Parameters[1].Display();
		}

		public override object ToValue()
		{
			return this.ToBooleanValue();
		}

		public override bool ToBooleanValue()
		{
			bool value1;
			bool value2;
			// An Unknown-typed operand is evaluated first; its ReturnType must then read Boolean,
			// or the bool unboxing is refused with an exception.
			if (Parameters[0].ReturnType == Identities.Unknown)
			{
				object temp = Parameters[0].ToValue();
				if (Parameters[0].ReturnType != Identities.Boolean)
					throw new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: boolean");
				value1 = (bool)temp;
			}
			else
				value1 = Parameters[0].ToBooleanValue();

			if (Parameters[1].ReturnType == Identities.Unknown)
			{
				object temp = Parameters[1].ToValue();
				if (Parameters[1].ReturnType != Identities.Boolean)
					throw new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: boolean");
				value2 = (bool)temp;
			}
			else
				value2 = Parameters[1].ToBooleanValue();

			// Both operands have already been evaluated, so there is no short-circuit. The result
			// is true only when both are true; true and false give false.
			return value1 == true ? value2 : false;
		}

		protected override void ParametersSet()
		{
			// Unknown is let through because it is checked at evaluation. Any other non-boolean
			// type is recorded on the providers, not thrown.
			if (Parameters[0].ReturnType != Identities.Boolean && Parameters[0].ReturnType != Identities.Unknown)
				Providers.AddException(new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: boolean"));
			if (Parameters[1].ReturnType != Identities.Boolean && Parameters[1].ReturnType != Identities.Unknown)
				Providers.AddException(new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: boolean"));
		}
	}
}
