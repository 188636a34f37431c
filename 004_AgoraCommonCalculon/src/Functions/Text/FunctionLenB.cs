/*
 * Returns, as the LENB formula function, the UTF-16 little-endian byte count of the text form of
 * its single parameter, with an empty reference counting as 0.
 */
using System.Text;

namespace Agora.Common.Calculon.Functions.Text
{
  internal class FunctionLenB : FunctionBase
  {
		const string _functionName = "LENB";
		
		public FunctionLenB(string parameters, ReferenceProviderList providers)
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
			// An empty reference is not evaluated, so it yields 0 bytes.
			if (Parameters[0].IsReference && ((Calculations.CalculationIdentity)Parameters[0]).Reference.IsEmpty)
			  return 0M;

			// ReturnType is read only after evaluation, which can turn an Unknown type into a
			// known one; a value that stays Unknown is rejected.
			object tmpValue = Parameters[0].ToValue();

			if (Parameters[0].ReturnType == Identities.Unknown)
				throw new InvalidFunctionParameterException(_functionName, "Unable to resolve value (Parameter 1)");

			string sourceValue = tmpValue.ToString();

			// Each UTF-16 code unit takes two bytes, so the result is twice the code-unit count:
			// "abc" gives 6.
			return Encoding.Unicode.GetByteCount(sourceValue);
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
			return "LENB(value)";
		}

		public override string GetFunctionDescriptionAt(int index)
		{
			return "Returns the number of bytes in the text representation of a value.";
		}
	}
}
