/*
 * Represents NULL in a formula. Any attempt to evaluate it, through ToValue or ToNumberValue,
 * throws FunctionHasNullResultException.
 */
using Agora.Common.Base;

namespace Agora.Common.Calculon.Constants
{
	internal class ConstantNull : CalculationReference
	{
		#region IFunction Members

		public override object ToValue()
		{
			return ToNumberValue();
		}

		public override decimal ToNumberValue()
		{
			throw new FunctionHasNullResultException();
		}

		public override string Display()
		{
			return "NULL";
		}

		public override Identities ReturnType
		{
			get
			{
				// It reports number so that type checks made before evaluation, such as those in
				// the arithmetic operators, accept it.
				return Identities.Number;
			}
		}
		#endregion

		public override bool IgnoreHiddenValues
		{
			get
			{
				return false;
			}
			set
			{
			}
		}
	}
}
