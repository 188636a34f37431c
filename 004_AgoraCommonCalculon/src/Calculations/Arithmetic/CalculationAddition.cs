/*
 * Adds two operands that are numbers or dates. Two numbers give a number, and any other mix gives
 * a date. ParametersSet records boolean or string operands in the provider list's exceptions
 * instead of throwing. ToValue evaluates both operands, checks their types again and throws on
 * anything else.
 */
using System;

namespace Agora.Common.Calculon.Calculations.Arithmetic
{
	internal class CalculationAddition : CalculationBase
	{
		public CalculationAddition(ReferenceProviderList providers)
			:base(2, providers)
		{
		}

		public override string Display()
		{
			return Parameters[0].Display() + " " + _operatorName + " " + Parameters[1].Display();
		}

		private string _operatorName = "+";

		public override object ToValue()
		{
			object result = Parameters[0].ToValue();
			// An operand's type is checked only after its ToValue runs, because an operand such as
			// this class only settles its ReturnType while it evaluates.
			if (Parameters[0].ReturnType != Identities.Number && Parameters[0].ReturnType != Identities.Date) throw new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: number, date");

			object result2 = Parameters[1].ToValue();
			if (Parameters[1].ReturnType != Identities.Number && Parameters[1].ReturnType != Identities.Date) throw new InvalidOperatorExpressionException(_operatorName, "Only the following data types are supported: number, date");

			// Every case except two numbers leaves the result typed as a date.
			_returnType = Identities.Date;

			if (Parameters[0].ReturnType == Identities.Number && Parameters[1].ReturnType == Identities.Number)
			{
				_returnType = Identities.Number;
				return ((decimal)result + (decimal)result2);
			}

			if (Parameters[0].ReturnType == Identities.Date && Parameters[1].ReturnType == Identities.Number)
			{
				// The day count is a decimal converted to double, so adding 1.5 moves the date
				// forward 36 hours.
				return ((DateTime)result).AddDays((double)(decimal)result2);
			}

			if (Parameters[0].ReturnType == Identities.Number && Parameters[1].ReturnType == Identities.Date)
			{
				return ((DateTime)result2).AddDays((double)(decimal)result);
			}

			DateTime temp = (DateTime)result;
			// Two dates are added by summing their ticks. A sum past DateTime.MaxValue makes the
			// DateTime constructor throw.
			return new DateTime(temp.Ticks + ((DateTime)result2).Ticks);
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
		/// This stays Unknown until ToValue has run at least once.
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
