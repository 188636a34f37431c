/*
 * Returns, as the LEN formula function, the number of UTF-16 code units in the text form of its
 * single parameter, with an empty reference counting as 0.
 */
namespace Agora.Common.Calculon.Functions.Text
{
  internal class FunctionLen : FunctionBase
  {
		const string _functionName = "LEN";
		
		public FunctionLen(string parameters, ReferenceProviderList providers)
		{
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
			return ToNumberValue();
		}

		public override decimal ToNumberValue()
		{
			// An empty reference is not evaluated, so it gives 0 without converting any value.
			if (Parameters[0].IsReference && ((Calculations.CalculationIdentity)Parameters[0]).Reference.IsEmpty)
			  return 0M;

			// ReturnType is checked after ToValue because evaluation can resolve a type that was
			// Unknown when parsed.
			object tmpValue = Parameters[0].ToValue();

			if (Parameters[0].ReturnType == Identities.Unknown)
				throw new InvalidFunctionParameterException(_functionName, "Unable to resolve value (Parameter 1)");

			string sourceValue = tmpValue.ToString();

			// String.Length counts code units, so a character stored as a surrogate pair counts as
			// 2.
			return sourceValue.Length;
		}

		public override Identities ReturnType
		{
			get { return Identities.Number; }
		}

		public override int ParameterDescriptionCount
		{
			get { return 1; }
		}

		public override string GetParameterDescriptionAt(int index)
		{
			return "LEN(value)";
		}

		public override string GetFunctionDescriptionAt(int index)
		{
			return "Returns the number of characters in the text representation of a value.";
		}
	}
}
