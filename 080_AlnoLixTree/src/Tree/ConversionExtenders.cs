using System;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// The conversions of DWConvertion as extension methods on database values and strings.
	/// </summary>
	internal static class ConversionExtenders
	{
		internal static Guid ToGuid(this object value)
		{
			return DWConvertion.ToGuid(value);
		}

		internal static bool ToBoolean(this object value)
		{
			return DWConvertion.ToBoolean(value);
		}
	}
}
