/*
 * Subtracts one operand from another, where each operand is a number or a date. Two numbers give a
 * number, and any other mix gives a date. ParametersSet records boolean or string operands as
 * provider exceptions. ToValue evaluates both operands, checks their types again and throws on
 * anything else.
 */
using System;

namespace Agora.Common.Calculon.Calculations.Arithmetic
{
	internal class CalculationSubtraction : CalculationBase
	{
		public CalculationSubtraction(ReferenceProviderList providers)
			:base(2, providers)
		{
		}

		public override string Display()
		{
			return Parameters[0].Display() + " " + _operatorName + " " + Parameters[1].Display();
		}

		private string _operatorName = "-";

		public override object ToValue()
		{
			object result = Parameters[0].ToValue();
			// ReturnType is read only after ToValue, because an operand such as another arithmetic
			// calculation sets its type while it evaluates.
			if (Parameters[0].ReturnType != Identities.Number && Parameters[0].ReturnType != Identities.Date) throw new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: number, date");

			object result2 = Parameters[1].ToValue();
			if (Parameters[1].ReturnType != Identities.Number && Parameters[1].ReturnType != Identities.Date) throw new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: number, date");

			_returnType = Identities.Date;

			if (Parameters[0].ReturnType == Identities.Number && Parameters[1].ReturnType == Identities.Number)
			{
				_returnType = Identities.Number;
				return ((decimal)result - (decimal)result2);
			}

			if (Parameters[0].ReturnType == Identities.Date && Parameters[1].ReturnType == Identities.Number)
			{
				// For example, a date minus 2 gives the date two days earlier.
				return ((DateTime)result).AddDays(-(double)(decimal)result2);
			}

			if (Parameters[0].ReturnType == Identities.Number && Parameters[1].ReturnType == Identities.Date)
			{
				// When the number comes first, the result is still the date moved back by that
				// many days, not a number.
				return ((DateTime)result2).AddDays(-(double)(decimal)result);
			}

			DateTime temp = (DateTime)result;
			// The tick difference becomes a DateTime. If the second date is later, the ticks are
			// negative and the constructor throws.
			return new DateTime(temp.Ticks - ((DateTime)result2).Ticks);
		}

		protected override void ParametersSet()
		{
			switch (Parameters[0].ReturnType)
			{
				case Identities.Boolean:
				case Identities.String:
					Providers.AddException(new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: number, date"));
					break;
			}

			switch (Parameters[1].ReturnType)
			{
				case Identities.Boolean:
				case Identities.String:
					Providers.AddException(new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: number, date"));
					break;
			}
		}

		/// <summary>
		/// This is Unknown until ToValue runs.
		/// </summary>
		private Identities _returnType = Identities.Unknown;
		public override Identities ReturnType
		{
			get
			{
				return _returnType;
			}
		}
	}
}
