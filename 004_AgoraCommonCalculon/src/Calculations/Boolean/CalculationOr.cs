/*
 * Logical OR of two boolean operands, returning a boolean. The base Parameters setter requires
 * exactly two operands and then calls ParametersSet to record known non-boolean types on the
 * providers. Unknown-typed operands are evaluated, re-checked and unboxed as bool in
 * ToBooleanValue.
 */
using System;

namespace Agora.Common.Calculon.Calculations.Boolean
{
	class CalculationOr : CalculationBase
	{
		private string _operatorName = "Or";
		
		public CalculationOr(ReferenceProviderList providers)
			: base(2, Identities.Boolean, providers)
		{

		}
		
		public override string Display()
		{
			return Parameters[0].Display() + " Or " + Parameters[1].Display();
		}

		public override object ToValue()
		{
			return this.ToBooleanValue();
		}

		public override bool ToBooleanValue()
		{
			bool value1;
			bool value2;
			// For an Unknown-typed operand, the value is fetched first; its ReturnType must then
			// be Boolean for the bool unboxing to be allowed.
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

			// Both operands are evaluated before this line, so there is no short-circuit. The
			// result is false only when both are false; false and true give true.
			return value1 == false ? value2 : true;
		}

		protected override void ParametersSet()
		{
			// Unknown passes because it is checked during evaluation. Other non-boolean types are
			// added to the providers' exceptions without throwing.
			if (Parameters[0].ReturnType != Identities.Boolean && Parameters[0].ReturnType != Identities.Unknown)
				Providers.AddException(new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: boolean"));
			if (Parameters[1].ReturnType != Identities.Boolean && Parameters[1].ReturnType != Identities.Unknown)
				Providers.AddException(new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: boolean"));
		}
	}
}
