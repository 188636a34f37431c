/*
 * Implements CODE, which returns the first byte of the UTF-16 encoding of the argument's text form
 * as a number. Construction throws on a wrong argument count and reports a collection argument
 * through providers.AddException. ToValue returns the result of ToNumberValue.
 */
using System;
using System.Text;

namespace Agora.Common.Calculon.Functions.Text
{
	internal class FunctionCode : FunctionBase
	{
		private const string _functionName = "CODE";
	
		public FunctionCode(string parameters, ReferenceProviderList providers)
		{
			ResolveParameters(parameters, providers);

			if (Parameters.Count !=1) 
			{ 
				throw new InvalidFunctionParameterException(_functionName, "Requires 1 parameter." ); 
			}

			if (Parameters[0].IsCollection == true)
			{
				providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported"));
			}
		}

		public override string Display()
		{
			return DisplayFunction(_functionName);
		}

		public override Object ToValue()
		{
			return ToNumberValue();
		}

		public override Decimal ToNumberValue()
		{
			// An empty reference gives 0 without evaluating the argument. An empty string gives 0
			// further down.
			if (Parameters[0].IsReference == true && ((Calculations.CalculationIdentity)Parameters[0]).Reference.IsEmpty == true)
			{
				return 0;
			}

			Object result = Parameters[0].ToValue();
			if (Parameters[0].ReturnType == Identities.Unknown)
			{
				throw new InvalidFunctionParameterException(_functionName, "Unable to resolve value (Parameter 1)");
			}
			string number = result.ToString(); 

			if (number.Length == 0)
			{
				return 0;
			}

			// Encoding.Unicode is little-endian, so this is the low byte of the first code unit.
			// "A" gives 65, U+0100 gives 0, and U+0141 also gives 65.
			return (Decimal)Encoding.Unicode.GetBytes(number)[0];
		}

		public override Identities ReturnType
		{
			get
			{
				return Identities.Number;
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
			return "CODE(value)";
		}

		public override String GetFunctionDescriptionAt(Int32 index)
		{
			return "Returns the ascii code of the first character of the text representation of a value.";
		}

	}
}
