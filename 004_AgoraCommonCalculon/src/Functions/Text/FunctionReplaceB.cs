/*
 * Builds the REPLACEB result: the first parameter's text with the characters covering a number of
 * UTF-16 bytes, from a one-based character position, replaced by the fourth parameter's text. The
 * constructor checks for four parameters and records collection problems and non-numeric start or
 * count types with the providers. ToStringValue evaluates all four parameters and checks their
 * ranges. It then appends, truncates and inserts, or encodes the tail, removes the counted bytes
 * and decodes the rest.
 */
using System.Text;
using System;

namespace Agora.Common.Calculon.Functions.Text
{
  internal class FunctionReplaceB : FunctionBase
  {
		private string _functionName = "REPLACEB";

		public FunctionReplaceB(string parameters, ReferenceProviderList providers)
		{
			// The count check needs resolved parameters; a wrong count throws, while the loop only
			// adds problems to providers.
			ResolveParameters(parameters, providers);

			if (Parameters.Count != 4)
				throw new InvalidFunctionParameterException(_functionName, "Requires 4 parameters");

			for (int i = 0; i < Parameters.Count; i++)
			{
				if (Parameters[i].IsCollection)
					providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported (Parameter " + (i + 1) + ")"));

				// Only the start and the byte count must be numeric; the first and fourth
				// parameters are used as text.
				if (i == 1 || i == 2)
				{
					if (Parameters[i].ReturnType != Identities.Number && Parameters[i].ReturnType != Identities.Unknown)
						providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter " + (i + 1) + ")"));
				}
			}
		}

		public override string Display()
		{
			return DisplayFunction(_functionName);
		}

		public override object ToValue()
		{
			return ToStringValue();
		}

		public override string ToStringValue()
		{
			object tmpValue;
			string origValue = "";
			string valueToInsert = "";

			// An empty reference stays empty text. ReturnType is read after ToValue because
			// evaluation can resolve an Unknown type.
			if (!Parameters[0].IsReference ||
					(Parameters[0].IsReference && !((Calculations.CalculationIdentity)Parameters[0]).Reference.IsEmpty))
			{
        tmpValue = Parameters[0].ToValue();

				if (Parameters[0].ReturnType == Identities.Unknown)
					throw new InvalidFunctionParameterException(_functionName, "Unable to resolve value (Parameter 1)");

				origValue = tmpValue.ToString();
			}

			decimal startIndex;

			switch (Parameters[1].ReturnType)
			{
				case Identities.Number:
					startIndex = Parameters[1].ToNumberValue();
					break;
				case Identities.Unknown:
					tmpValue = Parameters[1].ToValue();

					if (Parameters[1].ReturnType == Identities.Number)
						startIndex = (decimal)tmpValue;
					else
						throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 2)");
					break;
				default:
					throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 2)");
			}

			decimal countBytes;

			switch (Parameters[2].ReturnType)
			{
				case Identities.Number:
					countBytes = Parameters[2].ToNumberValue();
					break;
				case Identities.Unknown:
					tmpValue = Parameters[2].ToValue();

					if (Parameters[2].ReturnType == Identities.Number)
						countBytes = (decimal)tmpValue;
					else
						throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 3)");
					break;
				default:
					throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 3)");
			}

			// An empty fourth parameter gives nothing to insert, so the counted bytes are only
			// removed.
			if (!Parameters[3].IsReference ||
					  (Parameters[3].IsReference && !((Calculations.CalculationIdentity)Parameters[3]).Reference.IsEmpty))
			{
				tmpValue = Parameters[3].ToValue();

				if (Parameters[3].ReturnType == Identities.Unknown)
					throw new InvalidFunctionParameterException(_functionName, "Unable to resolve value (Parameter 4)");

				valueToInsert = tmpValue.ToString();
			}

			decimal zero = 0;

			// The start must be above zero. The count may be zero, in which case the text is
			// inserted and nothing is removed.
			if (startIndex <= zero)
				throw new InvalidFunctionParameterException(_functionName, "Only positive values are allowed (Parameter 2)");

			if (countBytes < zero)
				throw new InvalidFunctionParameterException(_functionName, "Only positive values are allowed (Parameter 3)");

			// A start past the last character appends: "abc" with start 4 and "X" gives "abcX".
			if (startIndex > origValue.Length)
				return origValue + valueToInsert;

			// The end of the run is measured in characters by halving the byte count. For
			// "abcdef", start 3 with 10 bytes gives 3 + 5 - 1 = 7 > 6, so everything from the
			// start is replaced and the result is "ab" plus the inserted text.
			if (startIndex + (countBytes / 2) - 1 > origValue.Length)
				return origValue.Substring(0, (int)startIndex - 1) + valueToInsert;

			// The tail from the start character is encoded, and countBytes bytes are dropped from
			// its front before it is decoded again; an odd count would split a character, so its
			// half code unit stays.
			countBytes -= countBytes % 2;
			// Example: "abcdef", start 3, 4 bytes and "XY": the tail "cdef" has 8 bytes, the first
			// 4 are dropped, the other 4 decode to "ef", and the result is "abXYef". With 3 bytes
			// the count becomes 2, so only "c" goes and the result is "abXYdef".
			byte[] stringBytes = Encoding.Unicode.GetBytes(origValue.Substring((int)startIndex - 1));
			// The range check above keeps the count within the tail's byte length. With "abcdef",
			// start 3 and 8 bytes, 3 + 4 - 1 = 6 passes, the whole 8-byte tail is dropped and this
			// array is empty.
			byte[] tmpBytes = new byte[stringBytes.Length - (int)countBytes];

			// Array.ConstrainedCopy either copies every requested byte or leaves the target
			// untouched.
			Array.ConstrainedCopy(stringBytes, (int)countBytes, tmpBytes, 0, stringBytes.Length - (int)countBytes);

			return origValue.Substring(0, (int)startIndex - 1) + valueToInsert + Encoding.Unicode.GetString(tmpBytes);
		}

		public override Identities ReturnType
		{
			get { return Identities.String; }
		}

		public override int ParameterDescriptionCount
		{
			get { return 1; }
		}

		public override string GetParameterDescriptionAt(int index)
		{
			return _functionName + "(valueOriginal, startIndex, countBytes, valueToInsert)";
		}

		public override string GetFunctionDescriptionAt(int index)
		{
			return "Return the text representation of valueOriginal with the characters starting at startIndex and countBytes in length replaced with the text representation of valueToInsert.";
		}
	}
}
