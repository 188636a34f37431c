/*
 * Wraps a single sub-expression. Display adds the parentheses so the grouping survives when the
 * formula text is rebuilt. Every value conversion and ReturnType pass straight through to the
 * inner calculation.
 */
using System;

namespace Agora.Common.Calculon.Calculations
{
	internal class CalculationBrackets : CalculationBase
	{
		public CalculationBrackets(ReferenceProviderList providers)
			:base(1, providers)
		{
		}

		public override string Display()
		{
			return "(" + Parameters[0].Display() + ")";
		}

		public override object ToValue()
		{
			return Parameters[0].ToValue();
		}

		public override bool ToBooleanValue()
		{
			return Parameters[0].ToBooleanValue();
		}

		public override DateTime ToDateTimeValue()
		{
			return Parameters[0].ToDateTimeValue();
		}

		public override decimal ToNumberValue()
		{
			return Parameters[0].ToNumberValue();
		}

		public override string ToStringValue()
		{
			return Parameters[0].ToStringValue();
		}

		/// <summary>
		/// This reflects the inner operand, so an enclosed sum or difference reports Unknown until
		/// it is evaluated.
		/// </summary>
		public override Identities ReturnType
		{
			get
			{
				return Parameters[0].ReturnType;
			}
		}
	}
}
