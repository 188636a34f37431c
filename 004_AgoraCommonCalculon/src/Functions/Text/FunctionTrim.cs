/*
 * Returns, as the TRIM formula function, the text form of its single parameter with white space
 * removed from both ends, with an empty reference giving empty text.
 */
using System;

namespace Agora.Common.Calculon.Functions.Text
{
  internal class FunctionTrim : FunctionBase
  {
		const string _functionName = "TRIM";

		public FunctionTrim(string parameters, ReferenceProviderList providers)
		{
			// The count check needs resolved parameters; a wrong count throws, while a collection
			// parameter is only recorded with providers.
			ResolveParameters(parameters, providers);

			if (Parameters.Count != 1)
				throw new InvalidFunctionParameterException(_functionName, "Requires 1 parameter.");

			if (Parameters[0].IsCollection)
				providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported"));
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
			// An empty reference is not evaluated, so it gives empty text.
			if (Parameters[0].IsReference && ((Calculations.CalculationIdentity)Parameters[0]).Reference.IsEmpty)
			  return "";

			// ReturnType is checked after ToValue because evaluation can resolve a type that was
			// Unknown when parsed.
			object tmpValue = Parameters[0].ToValue();

			if (Parameters[0].ReturnType == Identities.Unknown)
				throw new InvalidFunctionParameterException(_functionName, "Unable to resolve value (Parameter 1)");

			string sourceValue = tmpValue.ToString();

			// String.Trim with no arguments removes all Unicode white space at both ends,
			// including tabs and line breaks, and leaves runs of spaces inside the text as they
			// are.
			return sourceValue.Trim();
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
			return "TRIM(value)";
		}

		public override string GetFunctionDescriptionAt(int index)
		{
			return "Returns the text representation of a value with all leading and trailing spaces removed.";
		}
	}
}
