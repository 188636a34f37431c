/*
 * Multiplies two decimal operands and returns the product as a number. The base Parameters setter
 * enforces exactly two parameters and then calls ParametersSet to record operands of known
 * non-numeric types on the providers. Operands typed Unknown are evaluated and type-checked only
 * inside ToNumberValue. ToValue and Display both build on those two parameters.
 */
using System;

namespace Agora.Common.Calculon.Calculations.Arithmetic
{
	class CalculationMultiplication : CalculationBase
	{
		private string _operatorName = "*";
		
		public CalculationMultiplication(ReferenceProviderList providers)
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
			// An Unknown-typed operand is evaluated before its type is re-read; anything but
			// Number throws, because the cast needs a boxed decimal.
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


			// Decimal multiplication, so 2.5 * 4 gives 10.0. A product beyond the decimal range
			// throws OverflowException.
			return value1 * value2;
		}

		protected override void ParametersSet()
		{
			switch (Parameters[0].ReturnType)
			{
				case Identities.String:
				case Identities.Boolean:
				case Identities.Date:
					// String, boolean and date operands are added to the providers' exception
					// list; assignment carries on.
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
