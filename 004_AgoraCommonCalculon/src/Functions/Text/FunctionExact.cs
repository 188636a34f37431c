/*
 * Implements EXACT, which compares the text forms of two arguments and returns a Boolean.
 * Construction throws unless there are exactly two arguments, and it reports collection arguments
 * through providers.AddException.
 */
using System;

namespace Agora.Common.Calculon.Functions.Text
{
	internal class FunctionExact : FunctionBase
	{
		private const string _functionName = "EXACT";
	
		public FunctionExact(string parameters, ReferenceProviderList providers)
		{
			ResolveParameters(parameters, providers);

			if (Parameters.Count !=2) 
			{
				throw new InvalidFunctionParameterException(_functionName, "Requires 2 parameters"); 
			}

			for (Int32 i = 0; i < Parameters.Count; i++)
			{
				if (Parameters[i].IsCollection == true)
				{
					providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported (Parameter " + (i + 1).ToString() + ")"));
				}
			}
		}

		public override string Display()
		{
			return DisplayFunction(_functionName);
		}

		public override Object ToValue()
		{
			return ToBooleanValue();
		}

		public override Boolean ToBooleanValue()
		{
			Object genericResult;
			string value1 = "";
			string value2 = "";

			// The check short-circuits, so the cast to CalculationIdentity runs only for
			// references. An empty reference leaves value1 as "" without evaluating it.
			if (Parameters[0].IsReference == false || ((Calculations.CalculationIdentity)Parameters[0]).Reference.IsEmpty == false)
			{
				genericResult = Parameters[0].ToValue();
				if (Parameters[0].ReturnType == Identities.Unknown)
				{
					throw new InvalidFunctionParameterException(_functionName, "Unable to resolve value (Parameter 1)");
				}
				value1 = genericResult.ToString();
			}

			if (Parameters[1].IsReference == false || ((Calculations.CalculationIdentity)Parameters[1]).Reference.IsEmpty == false)
			{
				genericResult = Parameters[1].ToValue();
				if (Parameters[1].ReturnType == Identities.Unknown)
				{
					throw new InvalidFunctionParameterException(_functionName, "Unable to resolve value (Parameter 2)");
				}
				value2 = genericResult.ToString();
			}

			// string.Equals compares ordinally and is case-sensitive. "abc" against "ABC" is
			// false, while an empty reference against the literal "" is true.
			return value1.Equals(value2);
		}

		public override Identities ReturnType
		{
			get
			{
				return Identities.Boolean;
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
			return "EXACT(value1, value2)";
		}

		public override String GetFunctionDescriptionAt(Int32 index)
		{
			return "Returns true if the text representation of two values are identical.";
		}

	}
}
