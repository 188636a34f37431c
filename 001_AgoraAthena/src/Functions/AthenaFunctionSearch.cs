/*
 * Implements SEARCH, a case-insensitive search that returns the 1-based position of one text
 * inside another, starting from an optional position. Both text arguments are evaluated and
 * converted to strings, and an empty cell reference counts as empty text. The optional third
 * argument must resolve to a number. The search text is turned into a regular expression in which
 * "?" becomes a dot, "~*" and "~?" become literal characters and bare asterisks are dropped. A
 * failed match throws rather than returning a value.
 */
using System;
using Agora.Common.Calculon;
using Agora.Common.Calculon.Calculations;
using System.Text.RegularExpressions;

namespace Agora.Athena.Functions
{
	public class AthenaFunctionSearch : FunctionBase
	{
		private string _functionName = "SEARCH";

		public AthenaFunctionSearch(string parameters, ReferenceProviderList providers)
		{
			this.ResolveParameters(parameters, providers);
			if(this.Parameters.Count < 2 || this.Parameters.Count > 3)
			{
				throw new InvalidFunctionParameterException(_functionName, "Requires at least 2 and at most 3 parameters");
			}
			for(int i = 0; i < this.Parameters.Count; i++)
			{
				if(this.Parameters[i].IsCollection)
				{
					providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported (Parameter " + (i+1) + ")"));
				}
				if(i > 2)
				{
					if(this.Parameters[i].ReturnType != Identities.Number && this.Parameters[i].ReturnType != Identities.Unknown)
					{
						providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter) " + (i+1)));
					}
				}
			}

		}

		public override string Display()
		{
			return base.DisplayFunction(_functionName);
		}

		public override object ToValue()
		{
			//try to return a value that is right.
			return this.ToNumberValue();
		}

		public override decimal ToNumberValue()
		{
			string textToFind = "";
			string textToSearch = "";
			decimal position = 1.0m;

			// An empty referenced cell is skipped, so the text stays "". Otherwise ToValue runs
			// first, because the check that follows relies on evaluation having settled an Unknown
			// return type.
			if (!this.Parameters[0].IsReference || !(this.Parameters[0] as CalculationIdentity).Reference.IsEmpty)
			{
				object o = this.Parameters[0].ToValue();
				if(this.Parameters[0].ReturnType == Identities.Unknown)
				{
					throw new InvalidFunctionParameterException(_functionName, "Unable to resolve value (Parameter 1)");
				}
				textToFind = o.ToString();
			}
			if (!this.Parameters[1].IsReference || !(this.Parameters[1] as CalculationIdentity).Reference.IsEmpty)
			{
				object o = this.Parameters[1].ToValue();
				if (this.Parameters[1].ReturnType == Identities.Unknown)
				{
					throw new InvalidFunctionParameterException(_functionName, "Unable to resolve value (Parameter 2)");
				}
				textToSearch = o.ToString();
			}
			if(this.Parameters.Count > 2)
			{
				// A parameter whose type is unknown before evaluation is evaluated once and
				// checked again. Anything other than a number is rejected.
				switch(this.Parameters[2].ReturnType)
				{
					case Identities.Number:
						position = this.Parameters[2].ToNumberValue();
						break;
					case Identities.Unknown:
						object o = this.Parameters[2].ToValue();
						if(this.Parameters[2].ReturnType == Identities.Number)
						{
							position = (decimal) o;
						}
						else
						{
							throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 3)");
						}
						break;
					default: 
						throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 3)");
				}
			}
			
			// Escaped wildcards are swapped for placeholders first. The placeholders contain no
			// "*" or "?", so the next two replacements leave them alone, and afterwards they are
			// restored as regex escapes for a literal asterisk or question mark.
			textToFind = textToFind.Replace("~*", "{tildestar}");
			textToFind = textToFind.Replace("~?", "{tildequestionmark}");

			// For example, "b?d" becomes the pattern "b.d", "a*c" becomes "ac" and "a~*c" becomes
			// "a\*c".
			textToFind = textToFind.Replace("*", "");
			textToFind = textToFind.Replace('?', '.');

			textToFind = textToFind.Replace("{tildestar}", "\\*");
			textToFind = textToFind.Replace("{tildequestionmark}", "\\?");
			
			// Both sides are lowercased to make the match case-insensitive. The start position is
			// applied by cutting the searched text, so it is truncated to an int and must lie
			// between 1 and the text length plus one, or Substring throws.
			Regex r = new Regex(textToFind.ToLower());
			Match m = r.Match(textToSearch.Substring((int)position - 1).ToLower());
			if (m.Success)
			{
				// m.Index counts from the cut text, so adding the start maps it back. Finding "d"
				// in "abcde" from 3 searches "cde", matches at 1 and returns 4. An empty pattern
				// matches at index 0, so the result is the start itself.
				return m.Index + position;
			}
			else
			{
				throw new Exception("Not found");
			}
		}


		public override Identities ReturnType
		{
			get { return Identities.Number; }
		}

		public override int ParameterDescriptionCount
		{
			// GetParameterDescriptionAt ignores its index, so a single usage line is offered.
			get{return 1;}
		}

		public override string GetParameterDescriptionAt(int index)
		{
			return _functionName + "(valueToFind, valueToSearch, [startIndex])";
		}

		public override string GetFunctionDescriptionAt(int index)
		{
			return "Return the index of the text representation of valueToFind in the text representation of stringToSearch starting at startIndex (not case-sensitive, using wildcards)."; 
		}
	}
}
