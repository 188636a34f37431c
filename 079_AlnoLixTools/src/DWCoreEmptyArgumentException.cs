using System;
using System.Runtime.Serialization;

namespace AlnoLix.Tools
{
	/// <summary>
	/// A required argument or member value is null or empty.
	/// </summary>
	[Serializable]
	public class DWCoreEmptyArgumentException : DWCoreException
	{
		public DWCoreEmptyArgumentException(string argumentName)
			: base("The argument '{0}' must not be empty.", argumentName)
		{
		}

		protected DWCoreEmptyArgumentException(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}
	}

	/// <summary>
	/// DWConvertion's conversions of database values, called on the value itself.
	/// </summary>
	public static class DWConvertionExtenders
	{
		public static Guid ToGuid(this object value)
		{
			return DWConvertion.ToGuid(value);
		}

		public static bool ToBoolean(this object value)
		{
			return DWConvertion.ToBoolean(value);
		}
	}
}
