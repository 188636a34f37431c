/*
 * Implements TEXT, which formats the first argument with a .NET composite format string taken from
 * the second. Construction throws unless there are exactly two arguments. It reports collections
 * and a non-string format through providers.AddException. ToStringValue evaluates the value early
 * only when its type is Unknown, then resolves the format string and passes both to String.Format.
 */
using System;

namespace Agora.Common.Calculon.Functions.Text
{
	public class FunctionText : FunctionBase
	{
		private const string _functionName = "TEXT";
	
		public FunctionText(string parameters, ReferenceProviderList providers)
		{
			ResolveParameters(parameters, providers);

			if (Parameters.Count !=2) 
			{ 
				throw new InvalidFunctionParameterException(_functionName, "Requires 2 parameters." ); 
			}

			for (Int32 i = 0; i < Parameters.Count; i++)
			{
				if (Parameters[i].IsCollection == true)
				{
					providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported (Parameter " + (i + 1).ToString() + ")"));
				}
			}

			if (Parameters[1].ReturnType != Identities.String && Parameters[1].ReturnType != Identities.Unknown)
			{
				providers.AddException( new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: string (Parameter 2)" ));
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
			Object o = null;
			string formatMask;
			Object value = "";

			// An Unknown first argument is evaluated here so its type can be checked. An argument
			// of known type is left for evaluation at the end.
			if (Parameters[0].ReturnType == Identities.Unknown)
			{
				o = Parameters[0].ToValue();
				if (Parameters[0].ReturnType == Identities.Unknown)
				{
					throw new InvalidFunctionParameterException(_functionName, "Unable to resolve value (Parameter 1)" );
				}
				value = o;
			}

			// The format must resolve to a string, either by its declared type or after evaluating
			// an Unknown argument.
			switch (Parameters[1].ReturnType)
			{
				case Identities.String:
					formatMask = Parameters[1].ToStringValue();
					break;
				case Identities.Unknown:
					Object f = Parameters[1].ToValue();
					if (Parameters[1].ReturnType == Identities.String)
					{
						formatMask = (String)f;
					}
					else
					{
						throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: string (Parameter 2)" );
					}
					break;
				default:
					throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: string (Parameter 2)" );
			}

			// o is set only when parameter 1 was evaluated above; otherwise parameter 1 is
			// evaluated here and formatted.
			if (o == null)
			{
				// The mask is a composite format string, so "{0:0.00}" applied to 3.14159 gives
				// "3.14" in a culture that uses '.' as separator. A plain "0.00" has no
				// placeholder and is returned as it is, and a malformed mask throws
				// FormatException.
				return String.Format( formatMask, Parameters[0].ToValue());
			}
			return String.Format(formatMask, value);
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
			return "TEXT(value, format)";
		}

		public override String GetFunctionDescriptionAt(Int32 index)
		{
			return "Returns the value using the format provided.";
		}

	}
}
