/*
 * Implements UPPER, which returns the argument's text form in upper case. Construction throws
 * unless there is exactly one argument, and it reports a collection argument through
 * providers.AddException.
 */
using System;

namespace Agora.Common.Calculon.Functions.Text
{
	internal class FunctionUpper : FunctionBase
	{
		private const string _functionName = "UPPER";
	
		public FunctionUpper(string parameters, ReferenceProviderList providers)
		{
			ResolveParameters(parameters, providers);

			if (Parameters.Count !=1) 
			{ 
				throw new InvalidFunctionParameterException(_functionName, "Requires 1 parameter" ); 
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
			return ToStringValue();
		}

		public override String ToStringValue()
		{
			Object genericResult;
			string value = "";

			// An empty reference is converted as "" and never evaluated. The cast applies only to
			// reference parameters.
			if (Parameters[0].IsReference == false || ((Calculations.CalculationIdentity)Parameters[0]).Reference.IsEmpty == false)
			{
				genericResult = Parameters[0].ToValue();
				if (Parameters[0].ReturnType == Identities.Unknown)
				{
					throw new InvalidFunctionParameterException(_functionName, "Unable to resolve value (Parameter 1)");
				}
				value = genericResult.ToString();
			}

			// ToUpper without arguments follows the current culture's casing rules.
			return value.ToUpper();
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
			return "UPPER(value)";
		}

		public override String GetFunctionDescriptionAt(Int32 index)
		{
			return "Returns the text representation of value converted to uppercase.";
		}

	}
}
