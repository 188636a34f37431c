/*
 * Implements the spreadsheet CHAR function, which turns one numeric argument into the single
 * character with that code. A wrong argument count throws during construction. A collection or
 * non-numeric argument is only reported through providers.AddException. ToStringValue checks the
 * type again, because an argument of Unknown type is only settled by evaluating it.
 */
using System;

namespace Agora.Common.Calculon.Functions.Text
{
	internal class FunctionChar : FunctionBase
	{
		private const string _functionName = "CHAR";
	
		public FunctionChar(string parameters, ReferenceProviderList providers)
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

			if (Parameters[0].ReturnType != Identities.Number && Parameters[0].ReturnType != Identities.Unknown)
			{
				providers.AddException( new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 1)" ));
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
			Object o;
			decimal number;

			// An argument of Unknown type is evaluated first and its ReturnType is read again
			// afterwards. Only a Number result is accepted; anything else throws the same data
			// type error the constructor reports.
			switch (Parameters[0].ReturnType)
			{
				case Identities.Number:
					number = Parameters[0].ToNumberValue();
					break;
				case Identities.Unknown:
					o = Parameters[0].ToValue();
					if (Parameters[0].ReturnType == Identities.Number)
					{
						number = (decimal)o;
					}
					else
					{
						throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 1)" );
					}
					break;
				default:
					throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 1)" );
			}

			// The decimal is truncated toward zero before the cast, so 65.9 becomes 65 and gives
			// "A". A value outside the Int32 range makes the decimal conversion throw
			// OverflowException.
			return ((Char)(Int32)number).ToString();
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
			return "CHAR(number)";
		}

		public override String GetFunctionDescriptionAt(Int32 index)
		{
			return "Returns the character specified by the code number.";
		}

	}
}
