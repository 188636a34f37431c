/*
 * Implements a substring function that returns a run of characters from the argument's text form.
 * The name passed to the constructor replaces the default "MID" and appears in every error message
 * and in the parameter description. Construction throws unless there are exactly three arguments.
 * Collection arguments and a non-numeric second or third argument are reported through
 * providers.AddException. ToStringValue resolves the text, then the 1-based start and the
 * character count, and cuts the run off at the end of the text.
 */
using System;

namespace Agora.Common.Calculon.Functions.Text
{
	internal class FunctionMid : FunctionBase
	{
		/// <summary>
		/// This field is not const because the constructor overwrites it. The "MID" initializer is
		/// replaced before any use.
		/// </summary>
		private string _functionName = "MID";
	
		public FunctionMid(string parameters, ReferenceProviderList providers, string newFunctionName)
		{
			_functionName = newFunctionName;

			ResolveParameters(parameters, providers);

			if (Parameters.Count !=3) 
			{
				throw new InvalidFunctionParameterException(_functionName, "Requires 3 parameters"); 
			}

			for (Int32 i = 0; i < Parameters.Count; i++)
			{
				if (Parameters[i].IsCollection == true)
				{
					providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported (Parameter " + (i + 1).ToString() + ")"));
				}

				// The first argument may be of any type, since only its text form is used. The
				// other two must be numbers or still Unknown.
				if (i != 0
					&& Parameters[i].ReturnType != Identities.Number 
					&& Parameters[i].ReturnType != Identities.Unknown)
				{
					providers.AddException( new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter " + (i + 1).ToString() + ")" ));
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
			Object genericResult;
			string value = "";
			Decimal startIndex = 0.0m;
			Decimal charCount = 0.0m;

			if (Parameters[0].IsReference == false || ((Calculations.CalculationIdentity)Parameters[0]).Reference.IsEmpty == false)
			{
				genericResult = Parameters[0].ToValue();
				if (Parameters[0].ReturnType == Identities.Unknown)
				{
					throw new InvalidFunctionParameterException(_functionName, "Unable to resolve value (Parameter 1)");
				}
				value = genericResult.ToString();
			}

			// Start and count stay decimal until the final Substring, so the range checks below
			// see the fractional values.
			switch (Parameters[1].ReturnType)
			{
				case Identities.Number:
					startIndex = Parameters[1].ToNumberValue();
					break;
				case Identities.Unknown:
					genericResult = Parameters[1].ToValue();
					if (Parameters[1].ReturnType == Identities.Number)
					{
						startIndex = (Decimal)genericResult;
					}
					else
					{
						throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 2)" );
					}
					break;
				default:
					throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 2)" );
			}

			switch (Parameters[2].ReturnType)
			{
				case Identities.Number:
					charCount = Parameters[2].ToNumberValue();
					break;
				case Identities.Unknown:
					genericResult = Parameters[2].ToValue();
					if (Parameters[2].ReturnType == Identities.Number)
					{
						charCount = (Decimal)genericResult;
					}
					else
					{
						throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 3)" );
					}
					break;
				default:
					throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 3)" );
			}

			// Both values must be at least 1. A start of 1.5 passes and is later truncated to 1,
			// while a count of 0.5 is rejected.
			if (startIndex < 1)
			{
				throw new InvalidFunctionParameterException(_functionName, "Only positive values are allowed (Parameter 2)" );
			}
			if (charCount < 1)
			{
				throw new InvalidFunctionParameterException(_functionName, "Only positive values are allowed (Parameter 3)" );
			}

			// A start past the end gives "", so MID("Hello", 6, 2) is "".
			if (startIndex > value.Length)
			{
				return "";
			}

			// When the run would reach past the end, the rest of the text is returned:
			// MID("Hello", 4, 10) gives "lo". MID("Hello", 2, 3) goes on to the last line and
			// gives "ell".
			if (charCount + (startIndex - 1.0m) > value.Length)
			{
				return value.Substring((Int32)startIndex - 1);
			}

			return value.Substring((Int32)startIndex - 1, (Int32)charCount);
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
			return _functionName + "(value, startIndex, countChars)";
		}

		public override String GetFunctionDescriptionAt(Int32 index)
		{
			return "Returns a specific number of characters from the text representation of value at startIndex.";
		}
	}
}
