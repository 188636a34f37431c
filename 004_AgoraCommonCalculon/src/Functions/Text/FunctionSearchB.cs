/*
 * Builds the same wildcard, case-insensitive match as the character search, but reports its
 * position in UTF-16 bytes by doubling the one-based character position. The constructor checks
 * for two or three parameters and records collection problems with the providers. ToNumberValue
 * evaluates the texts and the optional start, matches from the start on and throws when there is
 * no match.
 */
using System.Text.RegularExpressions;

namespace Agora.Common.Calculon.Functions.Text
{
  /// <summary>
  /// SEARCHB returns twice the one-based character position of a case-insensitive match, in
  /// which ? and * are wildcards.
  /// </summary>
  internal class FunctionSearchB : FunctionBase
  {
	  private string _functionName = "SEARCHB";

		public FunctionSearchB(string parameters, ReferenceProviderList providers)
		{
			// Parameters must be resolved before their count is checked; a wrong count throws, and
			// the loop only adds problems to providers.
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
			// The default start of 1 searches the whole text.
			decimal startIndex = 1.0M;

			// An empty reference stays empty text; with an empty pattern the regular expression
			// matches at slice index 0. ReturnType is read after ToValue because evaluation can
			// resolve an Unknown type.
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
				// A Number is read directly, an Unknown is evaluated and kept only if it then
				// reports Number, and any other type throws.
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

			decimal zero = 0;

			// Only negative starts are rejected; the start then serves as a one-based index into
			// the searched text.
			if (startIndex < zero)
				throw new InvalidFunctionParameterException(_functionName, "Only positive values are allowed (Parameter 3)");

			// Both the pattern and the text are lower-cased, which makes the match
			// case-insensitive. The pattern is plain text in which ? stands for any one
			// character and * for any run; ~ before ?, * or ~ keeps that character.
			Regex findRegEx = new Regex(Regex.Replace(Regex.Escape(findValue.ToLower()), @"~(~|\\[*?])|\\([*?])",
				m => m.Groups[1].Success ? m.Groups[1].Value : (m.Value == "\\*" ? ".*" : ".")), RegexOptions.Singleline);
			// The slice from the start is matched, so match.Index counts from there.
			Match match = findRegEx.Match(searchValue.Substring((int)startIndex - 1).ToLower());

			if (match.Success)
			{
				// The character position is doubled into bytes. "b" in "abc" from start 1 has
				// slice index 1, giving 2 × (1 + 1) = 4, and from start 2 it gives 2 × (0 + 2) = 4
				// as well.
				return 2 * (match.Index + startIndex);
			}
			else
				throw new System.Exception("Not found");
		}

		public override Identities ReturnType
		{
			get { return Identities.Number; }
		}

		public override int ParameterDescriptionCount
		{
			get { return 1; }
		}

		public override string GetParameterDescriptionAt(int index)
		{
			return _functionName + "(valueToFind, valueToSearch, [startIndex])";
		}

		public override string GetFunctionDescriptionAt(int index)
		{
			return "Return the byte index of the text representation of valueToFind in the text representation of stringToSearch starting at startIndex (not case-sensitive, using wildcards).";
		}
	}
}
