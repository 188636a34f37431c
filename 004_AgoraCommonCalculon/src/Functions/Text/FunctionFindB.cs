/*
 * Computes the one-based byte position of one value's text inside another's text as the FINDB
 * formula function, with both texts encoded as UTF-16 little-endian. The constructor resolves the
 * parameter text through the providers and throws on a wrong count. It records collection and type
 * problems with the providers instead of throwing. ToNumberValue then evaluates the parameters,
 * turns both texts into bytes and hands them to the private Find scan, which compares bytes
 * exactly and so is case-sensitive. An empty reference counts as empty text, and when nothing
 * matches an exception is thrown instead of a result.
 */
using System;
using System.Text;

namespace Agora.Common.Calculon.Functions.Text
{
  internal class FunctionFindB : FunctionBase
  {
	  private string _functionName = "FINDB";

		public FunctionFindB(string parameters, ReferenceProviderList providers)
		{
			// Parameters is only filled by ResolveParameters, so the count check must follow it. A
			// wrong count throws at once, while the problems found in the loop are only added to
			// providers and construction goes on.
			ResolveParameters(parameters, providers);

			if (Parameters.Count < 2 || Parameters.Count > 3 )
				throw new InvalidFunctionParameterException(_functionName, "Requires at least 2 and at most 3 parameters");

			for (int i = 0; i < Parameters.Count; i++)
			{
				if (Parameters[i].IsCollection)
					providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported (Parameter " + (i + 1) + ")"));

				if (i > 2 && Parameters[i].ReturnType != Identities.Number && Parameters[i].ReturnType != Identities.Unknown)
					providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter " + (i + 1) + ")"));
			}
		}

		public override string Display()
		{
			return DisplayFunction(_functionName);
		}

		public override object ToValue()
		{
			return ToNumberValue();
		}

		public override decimal ToNumberValue()
		{
			object tmpValue;
			string findValue = "";
			string searchValue = "";
			decimal startIndex = 1.0M;

			// An empty reference is not evaluated and leaves the text empty. ReturnType is read
			// after ToValue, because evaluation can settle a type that was Unknown when parsed; if
			// it is still Unknown, the value is rejected.
			if (!Parameters[0].IsReference ||
					(Parameters[0].IsReference && !((Calculations.CalculationIdentity)Parameters[0]).Reference.IsEmpty))
			{
        tmpValue = Parameters[0].ToValue();

				if (Parameters[0].ReturnType == Identities.Unknown)
					throw new InvalidFunctionParameterException(_functionName, "Unable to resolve value (Parameter 1)");

				findValue = tmpValue.ToString();
			}

			if (!Parameters[1].IsReference ||
					(Parameters[1].IsReference && !((Calculations.CalculationIdentity)Parameters[1]).Reference.IsEmpty))
			{
        tmpValue = Parameters[1].ToValue();

				if (Parameters[1].ReturnType == Identities.Unknown)
					throw new InvalidFunctionParameterException(_functionName, "Unable to resolve value (Parameter 2)");

				searchValue = tmpValue.ToString();
			}

			if (Parameters.Count > 2)
			{
				// The start is a one-based byte offset. A Number is read directly, an Unknown is
				// evaluated and kept only if it then reports Number, and any other type throws.
				switch (Parameters[2].ReturnType)
				{
					case Identities.Number:
						startIndex = Parameters[2].ToNumberValue();
						break;
					case Identities.Unknown:
						tmpValue = Parameters[2].ToValue();

						if (Parameters[2].ReturnType == Identities.Number)
							startIndex = (decimal)tmpValue;
						else
							throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 3)");
						break;
					default:
						throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 3)");
				}
			}

			// With nothing to find, the start itself is the answer if it lies in 1 to 2 × length +
			// 1. For "abc" (6 bytes), starts 1 to 7 return themselves and 8 throws.
			if (findValue == "")
			{
				if (startIndex > 0 && startIndex < 2 * searchValue.Length + 2 )
					return startIndex;

				throw new System.Exception("Not found");
			}

			// searchBytes holds the text to find and findBytes the text being searched; Find takes
			// them in that order as the data and the pattern.
			byte[] searchBytes = Encoding.Unicode.GetBytes(findValue);
			byte[] findBytes = Encoding.Unicode.GetBytes(searchValue);

			// The one-based start becomes a zero-based byte offset, truncated by the cast, so 2.9
			// starts at offset 1.
			int index = Find(findBytes, searchBytes, (int)(startIndex - 1.0M));

			if (index == -1)
				throw new System.Exception("Not found");

			// Find gives a zero-based offset, so 1 is added: "b" in "ab" is found at byte 2 and
			// returned as 3.
			return index + 1;
		}

		/// <summary>
		/// Returns the zero-based offset of the first place at or after startIndex where every byte
		/// of dataToFind follows in order, or -1. It jumps between occurrences of the pattern's
		/// first byte with Array.IndexOf and checks the remaining bytes at each one. A candidate
		/// too near the end fails the bounds test instead of reading past the array. dataToFind
		/// needs at least one byte, and startIndex must lie between 0 and the array length or
		/// Array.IndexOf throws.
		/// </summary>
		private int Find(byte[] dataToSearch, byte[] dataToFind, int startIndex)
		{
			int foundIndex = Array.IndexOf(dataToSearch, dataToFind[0], startIndex);

			while (foundIndex != -1)
			{
				bool found = true;
			
				for (int i = 1; i < dataToFind.Length; i++)
				{
					if (foundIndex + i >= dataToSearch.Length || dataToSearch[foundIndex + i] != dataToFind[i])
					{
						found = false;
						break;
					}
				}

				if (found)
					return foundIndex;

				// The next candidate is searched from one byte after the failed one, so matches
				// that overlap a failed candidate are still found.
				foundIndex = Array.IndexOf(dataToSearch, dataToFind[0], foundIndex + 1);
			}

			return -1;
		}

		public override Identities ReturnType
		{
			get { return Identities.Number; }
		}

		public override int ParameterDescriptionCount
		{
			// Only one signature line exists, so GetParameterDescriptionAt ignores its index.
			get { return 1; }
		}

		public override string GetParameterDescriptionAt(int index)
		{
			return _functionName + "(stringToFind, stringToSearch, [startIndex])";
		}

		public override string GetFunctionDescriptionAt(int index)
		{
			return "Return the byte index of the text representation of valueToFind in the text representation of stringToSearch starting at startIndex.";
		}
	}
}
