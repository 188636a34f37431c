/*
 * Implements RIGHT, which returns the last characters of the argument's text form, one character
 * unless a count is given. Construction throws unless there are one or two arguments. It reports
 * collection arguments and a non-numeric count through providers.AddException. ToStringValue
 * resolves the text and count in the same steps as FunctionLeft and differs only in which end it
 * keeps.
 */
using System;

namespace Agora.Common.Calculon.Functions.Text
{
	public class FunctionRight : FunctionBase
	{
		private const string _functionName = "RIGHT";
	
		public FunctionRight(string parameters, ReferenceProviderList providers)
		{
			ResolveParameters(parameters, providers);

			if (Parameters.Count<1 || Parameters.Count > 2)
			{
				throw new InvalidFunctionParameterException(_functionName, "Requires at least 1 and at most 2 parameters.");
			}

			for (Int32 i = 0; i < Parameters.Count; i++)
			{
				if (Parameters[i].IsCollection == true)
				{
					providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported (Parameter " + (i + 1).ToString() + ")"));
				}
			}

			if (Parameters.Count > 1 && Parameters[1].ReturnType != Identities.Number && Parameters[1].ReturnType != Identities.Unknown)
			{
				providers.AddException( new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 2)" ));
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
			Int32 count = 1;

			// An empty reference counts as "" and is not evaluated. The cast runs only for
			// reference parameters.
			if (Parameters[0].IsReference == false || ((Calculations.CalculationIdentity)Parameters[0]).Reference.IsEmpty == false)
			{
				genericResult = Parameters[0].ToValue();
				if (Parameters[0].ReturnType == Identities.Unknown)
				{
					throw new InvalidFunctionParameterException(_functionName, "Unable to resolve value (Parameter 1)");
				}
				value = genericResult.ToString();
			}

			if (Parameters.Count > 1)
			{
				switch (Parameters[1].ReturnType)
				{
					case Identities.Number:
						// The count is truncated toward zero, so 1.9 keeps one character. A value
						// outside the Int32 range throws OverflowException.
						count = (Int32)Parameters[1].ToNumberValue();
						break;
					case Identities.Unknown:
						genericResult = Parameters[1].ToValue();
						if (Parameters[1].ReturnType == Identities.Number)
						{
							count = (Int32)(Decimal)genericResult;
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

			// A count of 0 passes and yields "" through Substring(value.Length). Negative counts
			// throw.
			if (count < 0)
			{
				throw new InvalidFunctionParameterException(_functionName, "Only positive values are allowed (Parameter 2)" );
			}

			// A count beyond the length returns the whole text, so Substring never gets a negative
			// start.
			if (count > value.Length)
			{
				return value;
			}

			// The start index is the length minus the count, so RIGHT("Hello", 3) starts at index
			// 2 and gives "llo".
			return value.Substring(value.Length - count);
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
			return "RIGHT(value, [countCharacters])";
		}

		public override String GetFunctionDescriptionAt(Int32 index)
		{
			return "Returns the rightmost characters from the text representation of a value.";
		}

	}
}
