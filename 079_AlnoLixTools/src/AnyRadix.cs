using System;

namespace AlnoLix.Tools
{
	/// <summary>
	/// Writes numbers in another radix; "Ra62" is radix 62 with the digits 0-9, A-Z, a-z.
	/// </summary>
	public static class AnyRadix
	{
		private const string Digits = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz";

		public static string ConvertToAnyRadix(Int64 value, string radix)
		{
			int radixBase = Convert.ToInt32(radix.Substring(2));
			if (radixBase < 2 || radixBase > Digits.Length)
				throw new ArgumentOutOfRangeException("radix");
			bool negative = value < 0;
			UInt64 rest = negative ? (UInt64)(-(value + 1)) + 1 : (UInt64)value;
			string result = string.Empty;
			do
			{
				result = Digits[(int)(rest % (UInt64)radixBase)] + result;
				rest /= (UInt64)radixBase;
			}
			while (rest > 0);
			return negative ? "-" + result : result;
		}
	}

	/// <summary>
	/// An argument value that the method does not support.
	/// </summary>
	[Serializable]
	public class DWCoreNotSupportedArgumentException : DWCoreException
	{
		public DWCoreNotSupportedArgumentException(string argumentName, object value)
			: base("The value '{1}' of argument '{0}' is not supported.", argumentName, value)
		{
		}

		protected DWCoreNotSupportedArgumentException(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
			: base(info, context)
		{
		}
	}
}
