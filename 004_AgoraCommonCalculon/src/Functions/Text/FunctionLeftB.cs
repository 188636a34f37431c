/*
 * Evaluates the first parameter as text, reads an optional byte count from the second, and cuts
 * the text's UTF-16 little-endian encoding to that many bytes before decoding it back. The
 * constructor resolves the parameters, throws on a wrong count and records collection and
 * non-numeric problems with the providers. The conversion happens only when ToStringValue runs.
 */
using System.Text;
using System;

namespace Agora.Common.Calculon.Functions.Text
{
	/// <summary>
	/// LEFTB returns the whole characters in the first countBytes UTF-16 bytes of the text form of
	/// a value, and one byte when no count is given.
	/// </summary>
	public class FunctionLeftB : FunctionBase
	{
		const string _functionName = "LEFTB";
		
		public FunctionLeftB(string parameters, ReferenceProviderList providers)
		{
			// Parameters is filled here, so the count check has to come after it; collection and
			// type problems are only recorded with providers, so construction still finishes.
			ResolveParameters(parameters, providers);

			if (Parameters.Count < 1 || Parameters.Count > 2 )
				throw new InvalidFunctionParameterException(_functionName, "Requires at least 1 and at most 2 parameters.");

			for (int i = 0; i < Parameters.Count; i++)
			{
				if (Parameters[i].IsCollection)
					providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported (Parameter " + (i + 1) + ")"));
			}

			if (Parameters.Count > 1 && Parameters[1].ReturnType != Identities.Number && Parameters[1].ReturnType != Identities.Unknown)
				providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 2)"));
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
			// Without a second parameter the count is 1, which the rounding below turns into 0
			// bytes, so the result is empty text.
			int lengthToExtract = 1;

			// An empty reference is not evaluated and stays empty text. ReturnType is read after
			// ToValue because evaluation can resolve a type that was Unknown when parsed.
			if (!Parameters[0].IsReference ||
					(Parameters[0].IsReference && !((Calculations.CalculationIdentity)Parameters[0]).Reference.IsEmpty))
			{
        tmpValue = Parameters[0].ToValue();
        if (Parameters[0].ReturnType == Identities.Unknown)
					throw new InvalidFunctionParameterException(_functionName, "Unable to resolve value (Parameter 1)");

				sourceValue = tmpValue.ToString();
			}

			if (Parameters.Count > 1)
			{
				// The int casts truncate toward zero, so a count of 3.9 becomes 3 bytes.
				switch (Parameters[1].ReturnType)
				{
					case Identities.Number:
						lengthToExtract = (int)Parameters[1].ToNumberValue();
						break;
					case Identities.Unknown:
						tmpValue = Parameters[1].ToValue();

						if (Parameters[1].ReturnType == Identities.Number)
							lengthToExtract = (int)(decimal)tmpValue;
						else
							throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 2)");
						break;
					default:
						throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 2)");
				}
			}

			// Zero passes this check and gives empty text.
			if (lengthToExtract < 0)
			{
				throw new InvalidFunctionParameterException(_functionName, "Only positive values are allowed (Parameter 2)");
			}

			byte[] tmpArray = Encoding.Unicode.GetBytes(sourceValue);

			// For "abc" (6 bytes), any count of 7 or more returns "abc" here. A count of exactly 6
			// takes the other branch and gives the whole text as well.
			if (lengthToExtract > tmpArray.Length)
			{
				return sourceValue;
			}
			else
			{
				// "abc" with 4 bytes gives "ab"; an odd count leaves out the half code unit it would
				// end in, so 3 bytes give "a".
				Array.Resize<byte>(ref tmpArray, lengthToExtract - lengthToExtract % 2);
				return Encoding.Unicode.GetString(tmpArray);
			}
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
			return "LEFTB(value, [countBytes])";
		}

		public override string GetFunctionDescriptionAt(int index)
		{
			return "Returns the leftmost bytes from the text representation of a value.";
		}
	}
}
