/*
 * Implements CONCATENATE, which joins the text forms of all arguments, in order, into one string.
 * It accepts one or more arguments. Collection arguments are walked with their enumerator, and
 * each element is appended in turn. An argument or element of Unknown type is evaluated and must
 * come out with a known type; otherwise an error naming the 1-based parameter position is thrown.
 */
using System;
using System.Text;
using System.Collections;
using Agora.Common.Calculon.Calculations;

namespace Agora.Common.Calculon.Functions.Text
{
	internal class FunctionConcatenate : FunctionBase
	{
		private const string _functionName = "CONCATENATE";

		public FunctionConcatenate(string parameters, ReferenceProviderList providers)
		{
			ResolveParameters(parameters, providers);

			if (Parameters.Count == 0)
			{
				throw new InvalidFunctionParameterException(_functionName, "Requires 1 or more parameters");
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
			//We just loop through the parameters and append them to any previous results
			Object genericResult;
			StringBuilder result = new StringBuilder();

			for (int i = 0; i < Parameters.Count; i++)
			{
				if (Parameters[i].IsCollection == true)
				{
					// Each element is cast to Calculatable, and its ReturnType is checked again
					// after ToValue. An element that is still Unknown fails with the position of
					// the whole collection argument, not the position of the element.
					IEnumerator enumerator = Parameters[i].GetEnumerator();
					while (enumerator.MoveNext())
					{
						switch (((Calculatable) enumerator.Current).ReturnType)
						{
							case Identities.Unknown:
								genericResult = ((Calculatable) enumerator.Current).ToValue();
								if (((Calculatable) enumerator.Current).ReturnType == Identities.Unknown)
								{
									throw new InvalidFunctionParameterException(_functionName, "Invalid data type: Parameter " + (i+1).ToString());
								}
								result.Append(genericResult.ToString());
								break;
							default:
								result.Append(((Calculatable) enumerator.Current).ToValue().ToString());
								break;
						}
					}
				}
				else
				{
					// Single-value arguments follow the same rule. CONCATENATE("a", 1) appends "a"
					// and then the ToString text of the number.
					switch (Parameters[i].ReturnType)
					{
						case Identities.Unknown:
							genericResult = Parameters[i].ToValue();
							if (Parameters[i].ReturnType == Identities.Unknown)
							{
								throw new InvalidFunctionParameterException(_functionName, "Invalid data type: Parameter " + (i + 1).ToString());
							}
							result.Append(genericResult.ToString());
							break;
						default:
							result.Append(Parameters[i].ToValue().ToString());
							break;
					}
				}
			}

			if (result.Length == 0)
			{
				//a lot of excel sheets with tests actually return null
				//when the empty string result is expected, so ensure we're compatible
				return null;
			}

			return result.ToString();
		}

		public override Identities ReturnType
		{
			get
			{
				return Identities.String;
			}
		}

		public override String GetParameterDescriptionAt(Int32 index)
		{
			return "CONCATENATE(value1, [value2], ...)";
		}

		public override Boolean IsAggregator
		{
			get
			{
				return true;
			}
		}

		public override string GetFunctionDescriptionAt(int index)
		{
			return "Returns all arguments converted to text and joined together.";
		}

	}
}
