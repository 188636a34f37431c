/*
 * Implements DOLLAR, which formats a number as currency text with a chosen count of decimal
 * places, two by default. The constructor throws unless there are one or two arguments, and it
 * reports collections or non-numeric arguments through providers.AddException. ToStringValue
 * evaluates the arguments, checking again any of Unknown type. It then builds a custom .NET
 * numeric format string from the current thread culture's currency symbol and applies it to the
 * value.
 */
using System;
using System.Text;
using System.Threading;

namespace Agora.Common.Calculon.Functions.Text
{
	public class FunctionDollar : FunctionBase
	{
		private const string _functionName = "DOLLAR";
	
		public FunctionDollar(string parameters, ReferenceProviderList providers)
		{
			ResolveParameters(parameters, providers);

			if (Parameters.Count<1 || Parameters.Count > 2)
			{
				throw new InvalidFunctionParameterException(_functionName, "Requires at least 1 and at most 2 parameters." ); 
			} 

			for (Int32 i = 0; i < Parameters.Count; i++)
			{
				if (Parameters[i].IsCollection == true)
				{
					providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported (Parameter " + (i + 1).ToString() + ")"));
				}

				if (Parameters[i].ReturnType != Identities.Number && Parameters[i].ReturnType != Identities.Unknown)
				{
					providers.AddException( new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter " + (i+1).ToString() + ")" ));
				}
			}
		}

		public override string Display()
		{
			return DisplayFunction(_functionName);
		}

		public override Object ToValue()
		{
			return ToStringValue();
		}

		public override String ToStringValue()
		{
			Object o;
			decimal value;
			// This count of decimal places is used when the second argument is omitted.
			decimal precisionZero = 2.0m;

			switch (Parameters[0].ReturnType)
			{
				case Identities.Number:
					value = Parameters[0].ToNumberValue();
					break;
				case Identities.Unknown:
					o = Parameters[0].ToValue();
					if (Parameters[0].ReturnType == Identities.Number)
					{
						value = (decimal)o;
					}
					else
					{
						throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 1)" );
					}
					break;
				default:
					throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 1)" );
			}

			// The second argument goes through the same Number or Unknown check as the first, and
			// errors report it as parameter 2.
			if (Parameters.Count > 1)
			{
				switch (Parameters[1].ReturnType)
				{
					case Identities.Number:
						precisionZero = Parameters[1].ToNumberValue();
						break;
					case Identities.Unknown:
						o = Parameters[1].ToValue();
						if (Parameters[1].ReturnType == Identities.Number)
						{
							precisionZero = (decimal)o;
						}
						else
						{
							throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 2)" );
						}
						break;
					default:
						throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 2)" );
				}
			}

			// The culture's currency symbol is written into a custom .NET format string as literal
			// text, followed by the invariant group and decimal placeholders.
			StringBuilder format = new StringBuilder();
			// A backslash before each character keeps every character of the symbol literal. This
			// matters for a multi-character symbol containing '.' or ',', which the custom format
			// would otherwise read as specifiers.
			foreach (char c in Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencySymbol)
			{
				format.Append('\\').Append(c);
			}
			format.Append("#");
			// The number format reads the group and decimal marks of the current culture, so this
			// only matches when those equal the currency separators, as in en-US where the result
			// is "$1,234.50" for two places.
			format.Append(",");
			format.Append("##0");
			format.Append(".");
			// The place count is truncated to an Int32, so 2.9 gives two zeros. A negative count
			// makes the String constructor throw ArgumentOutOfRangeException.
			format.Append(new String('0', (Int32)precisionZero));

			// The value is rounded to the placeholders given, so 1234.567 with two places prints
			// as "$1,234.57" under en-US.
			return value.ToString(format.ToString());
		}

		public override Identities ReturnType
		{
			get
			{
				return Identities.String;
			}
		}

		public override Int32 ParameterDescriptionCount
		{
			get
			{
				return 1;
			}
		}

		public override String GetParameterDescriptionAt(Int32 index)
		{
			return "DOLLAR(number, [countDecimalPlaces])";
		}

		public override String GetFunctionDescriptionAt(Int32 index)
		{
			return "Returns a number as text using the decimal places and the currency symbol.";
		}

	}
}
