/*
 * Supplies a fixed number constant shown as PI, evaluated through ToNumberValue.
 * IgnoreHiddenValues always reads false, and assignments to it are dropped.
 */
using Agora.Common.Base;

namespace Agora.Common.Calculon.Constants
{
	internal class ConstantPi : CalculationReference
	{
		#region IFunction Members

		public override object ToValue()
		{
			return ToNumberValue();
		}

		public override decimal ToNumberValue()
		{
			// The decimal is built from its low, middle and high parts with scale 14.
			return new decimal(-412474237, 73145, 0, false, 14);
		}

		public override string Display()
		{
			return "PI";
		}

		public override Identities ReturnType
		{
			get
			{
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
