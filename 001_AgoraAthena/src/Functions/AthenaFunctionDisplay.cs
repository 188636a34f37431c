/*
 * Implements a spreadsheet DISPLAY function, which yields the text a referenced cell shows rather
 * than its raw value. The constructor resolves the parameter text through the reference providers
 * and requires exactly one argument. A range argument does not stop construction; it is only
 * recorded as an error on the providers. Evaluation goes through ToStringValue, so ToValue and
 * ToStringValue return the same string.
 */
using Agora.Common.Calculon;
using Agora.Common.Calculon.Calculations;
using Agora.Athena.References;

namespace Agora.Athena.Functions
{
	class AthenaFunctionDisplay : FunctionBase
	{
		
		private const string _functionName = "DISPLAY";

		public AthenaFunctionDisplay(string parameters, ReferenceProviderList providers)
		{
			this.ResolveParameters(parameters, providers);
			// A wrong argument count throws during construction, while the range check below lets
			// construction finish.
			if(this.Parameters.Count != 1)
			{
				throw new InvalidFunctionParameterException(_functionName, "Requires 1 parameter.");
			}

				if(this.Parameters[0].IsCollection)
				{
					providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported"));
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
			if(this.Parameters[0].IsReference)
			{
				// The reference is evaluated before its cell's display text is read. A parameter
				// that is not a reference simply has its computed value turned into text.
				this.Parameters[0].ToValue();
				return ((this.Parameters[0] as CalculationIdentity).Reference as AthenaReferenceCell).Cell.GetDisplay();
			}
			else
			{
				return this.Parameters[0].ToValue().ToString();
			}
		}

		public override Identities ReturnType
		{
			get { return Identities.String; }
		}

		public override int ParameterDescriptionCount
		{
			get{return 1;}
		}

		public override string GetParameterDescriptionAt(int index)
		{
			return "DISPLAY(value)";
		}

		public override string GetFunctionDescriptionAt(int index)
		{
			return "Returns the display value."; 
		}
	}
}
