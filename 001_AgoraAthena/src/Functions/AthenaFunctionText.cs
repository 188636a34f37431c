/*
 * Implements TEXT, which renders a value as text through an Excel-style number format supplied as
 * the second argument. The constructor requires two arguments and records range arguments as
 * errors on the providers. It also rejects a format whose type is already known and is not string.
 * At evaluation, an unknown first argument is evaluated early, the format is resolved to a string
 * with its asterisks removed, and the value is rendered by ExcelValueFormatter in
 * ConditionalAbsoluted mode.
 */
using System;
using Agora.Common.Calculon;
using Agora.Common.ExcelNumberFormat;

namespace Agora.Athena.Functions
{
	public class AthenaFunctionText : FunctionBase
	{
		
		private const string _functionName = "TEXT";

		public AthenaFunctionText(string parameters, ReferenceProviderList providers)
		{
			this.ResolveParameters(parameters, providers);
			if(this.Parameters.Count != 2)
			{
				throw new InvalidFunctionParameterException(_functionName, "Requires 2 parameters.");
			}
			for(int i = 0; i < this.Parameters.Count; i++)
			{
				if(this.Parameters[i].IsCollection)
				{
					providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported (Parameter " + (i+1) + ")"));
				}
				
			}
            // An Unknown type passes here because it may still resolve to a string. ToStringValue
            // checks it again.
            if (this.Parameters[1].ReturnType != Identities.String && this.Parameters[1].ReturnType != Identities.Unknown)
            {
                providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: string (Parameter 2)"));
            }

		}

		public override string Display()
		{
			return base.DisplayFunction(_functionName);
		}

		public override object ToValue()
		{
            //try to return a value that is right.
            return this.ToStringValue();
		}

		public override string ToStringValue()
        {
            // Evaluating now settles the type of the first parameter, so the switch below can send
            // numbers to the numeric overload. The value itself is computed again there.
            if (this.Parameters[0].ReturnType == Identities.Unknown)
            {
                object o = this.Parameters[0].ToValue();
                if (this.Parameters[0].ReturnType == Identities.Unknown)
                {
                    throw new InvalidFunctionParameterException(_functionName, "Unable to resolve value (Parameter 1)");
                }
            }
            string format;

			switch (this.Parameters[1].ReturnType)
			{
				case Identities.String:
					format = this.Parameters[1].ToStringValue();
					break ;
				// A format whose type is unknown is evaluated once. The value is used only if it
				// then reports String.
				case Identities.Unknown:
					object o = this.Parameters[1].ToValue();
                    if (this.Parameters[1].ReturnType == Identities.String)
                    {
						format = (string) o;
					} 
					else
					{
						throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: string (Parameter 2)");
					}
					break ;
				default :
					throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: string (Parameter 2)");
			}
			// For example, "* #,##0" becomes " #,##0" before formatting.
			format = format.Replace("*", "");
			switch (this.Parameters[0].ReturnType)
			{

				// Numbers go through the double overload. Dates, strings and any other values are
				// passed on as objects.
				case Identities.Number:
				{
					ExcelValueFormatter formatter = new ExcelValueFormatter(format, Agora.Common.ExcelNumberFormat.ExcelFormatDisplayModes.ConditionalAbsoluted);
					return formatter.ToValue((double)this.Parameters[0].ToNumberValue(), 0, null).Value;
				}
				default:
				{
					ExcelValueFormatter formatter = new ExcelValueFormatter(format, Agora.Common.ExcelNumberFormat.ExcelFormatDisplayModes.ConditionalAbsoluted);
					return formatter.ToValue(this.Parameters[0].ToValue(), 0, null).Value;
				}
				
			}
		}

		public override Identities ReturnType
		{
			get { return Identities.String; }
		}

		public override int ParameterDescriptionCount
		{
			// GetParameterDescriptionAt returns the same single usage line for every index.
			get
			{
				return 1;
			}
		}

		public override string GetParameterDescriptionAt(int index)
		{
			return "TEXT(value, format)";
		}

		public override string GetFunctionDescriptionAt(int index)
		{
			return "Returns the value using the Excel cell format provided."; 
		}
	}
}
