/*
 * Builds the REPLACE result: the first parameter's text with a run of characters, given by a
 * one-based start and a character count, swapped for the fourth parameter's text. The constructor
 * checks for exactly four parameters and records collection problems and non-numeric start or
 * count types with the providers. ToStringValue evaluates all four parameters in order and rejects
 * a start below 1 or a negative count. It then assembles the result in one of three ways,
 * depending on where the run falls relative to the end of the text.
 */
using System;

namespace Agora.Common.Calculon.Functions.Text
{
  internal class FunctionReplace : FunctionBase
  {
		private string _functionName = "REPLACE";

		public FunctionReplace(string parameters, ReferenceProviderList providers)
		{
			// Parameters must be resolved before the count can be checked; a wrong count throws,
			// and the loop only records problems with providers.
			ResolveParameters(parameters, providers);

			if (Parameters.Count != 4)
				throw new InvalidFunctionParameterException(_functionName, "Requires 4 parameters");

			for (int i = 0; i < Parameters.Count; i++)
			{
				if (Parameters[i].IsCollection)
					providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported (Parameter " + (i + 1) + ")"));

				// Only the start and the count must be numeric; the first and fourth parameters
				// are used as text.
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

			// An empty reference stays empty text. ReturnType is checked after ToValue because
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

			// Every path through this switch either assigns startIndex or throws, which is what
			// lets the later checks read it.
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

			decimal countChars;

			switch (Parameters[2].ReturnType)
			{
				case Identities.Number:
					countChars = Parameters[2].ToNumberValue();
					break;
				case Identities.Unknown:
					tmpValue = Parameters[2].ToValue();

					if (Parameters[2].ReturnType == Identities.Number)
						countChars = (decimal)tmpValue;
					else
						throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 3)");
					break;
				default:
					throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 3)");
			}

			// An empty fourth parameter leaves nothing to insert, so the run is just removed.
			if (!Parameters[3].IsReference ||
					(Parameters[3].IsReference && !((Calculations.CalculationIdentity)Parameters[3]).Reference.IsEmpty))
			{
        tmpValue = Parameters[3].ToValue();

				if (Parameters[3].ReturnType == Identities.Unknown)
					throw new InvalidFunctionParameterException(_functionName, "Unable to resolve value (Parameter 4)");

				valueToInsert = tmpValue.ToString();
			}

			decimal zero = 0;

			// A count of zero passes and inserts without removing anything.
			if (startIndex < 1)
				throw new InvalidFunctionParameterException(_functionName, "Only positive values are allowed (Parameter 2)");

			if (countChars < zero)
				throw new InvalidFunctionParameterException(_functionName, "Only positive values are allowed (Parameter 3)");

			// A start past the end appends: "abc" with start 5 and "X" gives "abcX".
			if (startIndex > origValue.Length)
				return origValue + valueToInsert;

			// If the run reaches past the end, everything from the start on is dropped. For
			// "abcdef", start 3 and count 10 give 12 - 1 = 11 > 6, so the result is "ab" plus the
			// inserted text.
			if ((int)(startIndex + countChars) - 1 > origValue.Length)
				return origValue.Substring(0, (int)startIndex - 1) + valueToInsert;

			// Example: "abcdef", start 3, count 2 and "XY" keep "ab", resume at index 4 and give
			// "abXYef". A run ending exactly at the end gives Substring(Length), which is empty.
			return origValue.Substring(0, (int)startIndex - 1) + valueToInsert + origValue.Substring((int)(startIndex + countChars) - 1);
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
			return _functionName + "(valueOriginal, startIndex, countChars, valueToInsert)";
		}

		public override string GetFunctionDescriptionAt(int index)
		{
			return "Return the text representation of valueOriginal with the characters starting at startIndex and countChars in length replaced with the text representation of valueToInsert.";
		}
	}
}
