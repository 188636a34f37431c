/*
 * Divides one decimal operand by another and returns the quotient as a number. Operands arrive
 * through the base Parameters setter, which requires exactly two and then calls ParametersSet to
 * record type errors for operands whose type is already known. Operands typed Unknown are checked
 * later, when ToNumberValue evaluates them. ToValue boxes that same decimal result.
 */
using System;
using DivideByZeroException = System.DivideByZeroException;

namespace Agora.Common.Calculon.Calculations.Arithmetic
{
	class CalculationDivision : CalculationBase
	{
		private string _operatorName = "/";
		
		public CalculationDivision(ReferenceProviderList providers)
			: base(2, Identities.Number, providers)
		{

		}
		
		public override string Display()
		{
			// Shows the division in infix form with spaces; operands displaying 10 and 4 give "10
			// / 4".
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
			// An Unknown-typed operand is evaluated first, then its ReturnType is read again and
			// must be Number, because the unboxing cast below needs a boxed decimal.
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


			// A zero divisor is rejected before dividing. Otherwise 10 / 4 returns 2.5.
			if(value2 == 0) throw new DivideByZeroException();
			return value1 / value2;
		}

		protected override void ParametersSet()
		{
			switch (Parameters[0].ReturnType)
			{
				case Identities.String:
				case Identities.Boolean:
				case Identities.Date:
					// A string, boolean or date operand is added to the providers' exceptions
					// instead of being thrown, so the assignment still completes; Number and
					// Unknown pass.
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
