/*
 * Implements LEFT, which returns the first characters of the argument's text form, one character
 * unless a count is given. Construction throws unless there are one or two arguments. It reports
 * collection arguments and a non-numeric count through providers.AddException. ToStringValue
 * resolves the text, then the count, and finally limits the count by the text length.
 */
using System;

namespace Agora.Common.Calculon.Functions.Text
{
	public class FunctionLeft : FunctionBase
	{
		private const string _functionName = "LEFT";
	
		public FunctionLeft(string parameters, ReferenceProviderList providers)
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

			// An empty reference is treated as "" without evaluation. The short-circuit limits the
			// cast to reference parameters.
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
						// The decimal count is truncated toward zero, so 2.9 becomes 2. A value
						// outside the Int32 range throws OverflowException on conversion.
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

			// A count of zero passes this check and gives "". Any negative count throws.
			if (count < 0)
			{
				throw new InvalidFunctionParameterException(_functionName, "Only positive values are allowed (Parameter 2)" );
			}

			// A count beyond the length returns the whole text. LEFT("Hello", 10) is "Hello",
			// while LEFT("Hello", 3) reaches Substring and gives "Hel".
			if (count > value.Length)
			{
				return value;
			}

			return value.Substring(0, count);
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
			return "LEFT(value, [countCharacters])";
		}

		public override String GetFunctionDescriptionAt(Int32 index)
		{
			return "Returns the leftmost characters from the text representation of a value.";
		}

	}
}
