/*
 * Evaluates one text parameter and two numeric ones, checks that both numbers are at least 1, and
 * copies the requested bytes out of the text's UTF-16 little-endian encoding before decoding them
 * back. The constructor only checks the count and records collection and type problems with the
 * providers. Range errors therefore surface only when ToStringValue runs.
 */
using System.Text;
using System;

namespace Agora.Common.Calculon.Functions.Text
{
  /// <summary>
  /// MIDB returns the whole characters in countBytes UTF-16 bytes starting at a one-based character position.
  /// </summary>
  internal class FunctionMidB : FunctionBase
  {
		const string _functionName = "MIDB";

		public FunctionMidB(string parameters, ReferenceProviderList providers)
		{
			// The count check needs the parameters resolved first; a wrong count throws, while
			// per-parameter problems are only recorded with providers.
			ResolveParameters(parameters, providers);

			if (Parameters.Count != 3)
				throw new InvalidFunctionParameterException(_functionName, "Requires 3 parameters");

			for (int i = 0; i < Parameters.Count; i++)
			{
				if (Parameters[i].IsCollection)
					providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported (Parameter " + (i + 1) + ")"));

				if (i != 0 && Parameters[i].ReturnType != Identities.Number && Parameters[i].ReturnType != Identities.Unknown )
					providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter " + (i + 1) + ")"));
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
			string sourceValue = "";
			// Both defaults are overwritten, since three parameters are required and each switch
			// below either assigns or throws.
			decimal startIndex = 1;
			decimal countBytes = 1;

			// An empty reference stays empty text. ReturnType is checked after ToValue because
			// evaluation can resolve an Unknown type.
			if (!Parameters[0].IsReference ||
					(Parameters[0].IsReference && !((Calculations.CalculationIdentity)Parameters[0]).Reference.IsEmpty))
			{
        tmpValue = Parameters[0].ToValue();

				if (Parameters[0].ReturnType == Identities.Unknown)
					throw new InvalidFunctionParameterException(_functionName, "Unable to resolve value (Parameter 1)");

				sourceValue = tmpValue.ToString();
			}

			// A Number is read directly, an Unknown is evaluated and kept only if it then reports
			// Number, and any other type throws.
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

			decimal one = 1;

			if (startIndex < one)
				throw new InvalidFunctionParameterException(_functionName, "Only positive values are allowed (Parameter 2)");

			if (countBytes < one)
				throw new InvalidFunctionParameterException(_functionName, "Only positive values are allowed (Parameter 3)");

			byte[] sourceBytes = Encoding.Unicode.GetBytes(sourceValue);

			// A start past the last character gives empty text: "abcdef" with start 7 returns "".
			if (startIndex > sourceValue.Length)
				return "";

			// When the bytes from the start would run past the end, the rest of the text from the
			// start is returned. For "abcdef" (12 bytes), start 3 and count 9 need 9 + 4 = 13
			// bytes, so the result is "cdef".
			if (countBytes + (startIndex - 1.0M) * 2.0M > sourceBytes.Length)
				return sourceValue.Substring((int)startIndex - 1);
			
			// An odd byte count would end in half a code unit, so that half is left out.
			countBytes -= countBytes % 2;
			// Example: "abcdef", start 3 and count 5 keep 4 bytes copied from byte offset 4,
			// giving "cd". A count of 1 becomes 0 and gives empty text.
			byte[] tmpArray = new byte[(int)countBytes];

			// Character position start maps to byte offset (start - 1) × 2, and the int casts
			// truncate any fraction.
			Array.Copy(sourceBytes, ((int)startIndex - 1) * 2, tmpArray, 0, (int)countBytes); 

			return Encoding.Unicode.GetString(tmpArray);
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
			return "MIDB(value, startIndex, countBytes)";
		}

		public override string GetFunctionDescriptionAt(int index)
		{
			return "Returns a specific number of bytes from the text representation of value at startIndex.";
		}
	}
}
