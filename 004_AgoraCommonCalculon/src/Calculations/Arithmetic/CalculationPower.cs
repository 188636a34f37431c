/*
 * Raises a numeric base to a numeric exponent and returns a decimal. The base Parameters setter
 * requires exactly two operands and then calls ParametersSet to check their known types.
 * Unknown-typed operands are evaluated and checked inside ToNumberValue. The power itself is
 * computed in double precision.
 */
using System;

namespace Agora.Common.Calculon.Calculations.Arithmetic
{
	class CalculationPower : CalculationBase
	{
		private string _operatorName = "^";
		
		public CalculationPower(ReferenceProviderList providers)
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
			// An Unknown-typed operand is evaluated before its ReturnType is re-read; it must be
			// Number so that the unboxing cast succeeds.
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


			// Both values go through double for Math.Pow and back, so 2 ^ 10 gives 1024 but digits
			// beyond double precision are lost. A NaN or infinite result, such as -8 ^ 0.5, makes
			// the decimal cast throw OverflowException.
			return (decimal)Math.Pow((double)value1, (double)value2);
		}

		protected override void ParametersSet()
		{
			// A string, boolean or date base throws right away, ending the Parameters assignment
			// with an exception.
			switch (Parameters[0].ReturnType)
			{
				case Identities.String:
				case Identities.Boolean:
				case Identities.Date:
					throw new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: number");
				default:
					break;
			}
			switch (Parameters[1].ReturnType)
			{
				case Identities.String:
				case Identities.Boolean:
				case Identities.Date:
					// A string, boolean or date exponent is only added to the providers'
					// exceptions.
					this.Providers.AddException(new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: number"));
					break;
				default:
					break;
			}
		}

	}
}
