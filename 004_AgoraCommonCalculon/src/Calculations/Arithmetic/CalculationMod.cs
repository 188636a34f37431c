/*
 * Computes the decimal remainder of two operands and returns it as a number. The base Parameters
 * setter requires exactly two parameters and then runs ParametersSet, which records operands of a
 * known non-numeric type on the providers. Unknown-typed operands are evaluated first and checked
 * only when ToNumberValue runs.
 */
using System;

namespace Agora.Common.Calculon.Calculations.Arithmetic
{
	class CalculationMod : CalculationBase
	{
		private string _operatorName = "%";
		
		public CalculationMod(ReferenceProviderList providers)
			: base(2, Identities.Number, providers)
		{

		}
		
		public override string Display()
		{
			return this.Parameters[0].Display() + " " + _operatorName + " " + Parameters[1].Display();
		}

		public override object ToValue()
		{
			return this.ToNumberValue();
		}

		public override decimal ToNumberValue()
		{
			decimal value1;
			decimal value2;
			// For an Unknown-typed operand, the value is fetched before its ReturnType is checked
			// again, and it must unbox as a decimal.
			if (Parameters[0].ReturnType == Identities.Unknown)
			{
				object temp = Parameters[0].ToValue();
				if (Parameters[0].ReturnType != Identities.Number)
					throw new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: number");
				value1 = (decimal)temp;
			}
			else
				value1 = Parameters[0].ToNumberValue();
			
			if (Parameters[1].ReturnType == Identities.Unknown)
			{
				object temp = Parameters[1].ToValue();
				if (Parameters[1].ReturnType != Identities.Number)
					throw new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: number");
				value2 = (decimal)temp;
			}
			else
				value2 = Parameters[1].ToNumberValue();


			// The C# decimal remainder keeps the dividend's sign: 7 % 3 is 1 and -7 % 3 is -1. A
			// zero divisor makes the runtime throw DivideByZeroException.
			return value1 % value2;
		}

		protected override void ParametersSet()
		{
			switch (Parameters[0].ReturnType)
			{
				case Identities.String:
				case Identities.Boolean:
				case Identities.Date:
					// A string, boolean or date operand is recorded on the providers, not thrown,
					// so setting the parameters does not fail here.
					this.Providers.AddException(new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: number"));
					break;
				default:
					break;
			}
			switch (Parameters[1].ReturnType)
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
