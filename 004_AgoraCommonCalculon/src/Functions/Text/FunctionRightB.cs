/*
 * Implements RIGHTB, which takes the last bytes of the UTF-16 little-endian encoding of the
 * argument's text form and converts them back to text. Construction throws unless there are one or
 * two arguments. It reports collection arguments and a non-numeric count through
 * providers.AddException. ToStringValue resolves the text and count like FunctionRight, but it
 * measures the count in bytes, two per UTF-16 code unit.
 */
using System;
using System.Text;

namespace Agora.Common.Calculon.Functions.Text
{
	public class FunctionRightB : FunctionBase
	{
		private const string _functionName = "RIGHTB";
	
		public FunctionRightB(string parameters, ReferenceProviderList providers)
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
			// This is the default when no count is given. The even rounding below turns it into 0,
			// so a one-argument call gives "".
			Int32 count = 1;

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
						// The count is truncated toward zero before use, so 4.7 counts as 4 bytes.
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

			if (count < 0)
			{
				throw new InvalidFunctionParameterException(_functionName, "Only positive values are allowed (Parameter 2)" );
			}

			Byte[] bytes = Encoding.Unicode.GetBytes(value);

			// A count above the byte total returns the text unchanged. A count equal to the total
			// copies every byte, so "Hello" (10 bytes) with 10 also gives "Hello".
			if (count > bytes.Length)
			{
				return value;
			}

			// An odd count would split a character, so its half code unit is left out: for "abc"
			// with count 3 the result is "c".
			count -= count % 2;
			Byte[] withoutLeftmost = new Byte[count];
			// Copies the trailing count bytes. "Hello" with 4 takes bytes 6 to 9, which decode to
			// "lo".
			Array.Copy(bytes, bytes.Length - count, withoutLeftmost, 0, count);
            return Encoding.Unicode.GetString(withoutLeftmost);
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
			return "RIGHTB(value, [countBytes])";
		}

		public override String GetFunctionDescriptionAt(Int32 index)
		{
			return "Returns the rightmost bytes from the text representation of a value.";
		}

	}
}
