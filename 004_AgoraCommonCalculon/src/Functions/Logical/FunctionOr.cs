using System;

namespace Agora.Common.Calculon.Functions.Logical
{
	/// <summary>
	/// Summary description for FunctionOr.
	/// </summary>
	internal class FunctionOr : FunctionBase
	{
		/// <summary>
		/// Name shown by Display and carried in every parameter exception this function raises.
		/// </summary>
		private const string _functionName = "OR";

		#region Constructors

		/// <summary>
		/// Creates a new instance of Or
		/// </summary>
		public FunctionOr(string parameters, ReferenceProviderList providers)
		{
			// Resolve the collected parameters
			ResolveParameters(parameters, providers);

			// Check for the type of the parameters
			if(Parameters.Count == 0)
			{
				// OR with no arguments is rejected at construction, so evaluation can assume at
				// least one parameter.
				throw new InvalidFunctionParameterException(_functionName, "Requires 1 or more parameters");
			}

			// Check for all parameters - they have to be Boolean or Unknown
			for(int index = 0; index < Parameters.Count; index++)
			{
				// Non-Boolean or Unknown
				if(!(Parameters[index].ReturnType == Identities.Boolean
					|| Parameters[index].ReturnType == Identities.Unknown))
				{
					// Type mismatches are recorded on the provider list rather than thrown, so
					// construction still finishes and other errors can be collected. Unknown is
					// let through because its type is only known once the value is fetched.
					providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: boolean"));
				}
			}
		}

		#endregion

		#region ICalculatable Members

		/// <summary>
		/// Displays a well formed calculatable object
		/// </summary>
		/// <returns>Well formed calculatable</returns>
		public override string Display()
		{
			return base.DisplayFunction(_functionName);
		}

		/// <summary>
		/// Converts the value of this instance to a System.Object object equivalent.
		/// </summary>
		/// <returns></returns>
		public override object ToValue()
		{
			return this.ToBooleanValue();
		}

		/// <summary>
		/// Converts the value of this instance to a System.bool object equivalent.
		/// </summary>
		public override bool ToBooleanValue()
		{
			// A negative value marks a true result, and the loop returns as soon as it sees one.
			double dblResult = 0;
			// Stays false throughout, so it only matters as the result when no argument is true.
			bool boolResult = false;

			// Walk through the parameter list
			for(int index = 0; index < Parameters.Count; index++)
			{
				// Is this parameter a collection of values?
				if(Parameters[index].IsCollection)
				{
					// Get the Enumerator for it
					IEnumeratorCalculon<Calculatable> enumerator = Parameters[index].GetEnumerator();

					// Walk through the enumarator
					while(enumerator.MoveNext())
					{
						// Process the value
						switch(enumerator.Current.ReturnType)
						{
							// Boolean
							case Identities.Boolean:
							
								// Grab the Boolean value
								bool value1 = enumerator.Current.ToBooleanValue();

								// Perform the or on this boolean
								dblResult = (value1 || boolResult) ? -1 : 0;
								// Each collection element is tested on its own. The first true
								// element ends the whole evaluation early.
								break;

							// Unkown
							case Identities.Unknown:
							
								// Grab the value of the referenced data
								object value2 = enumerator.Current.ToValue();

								// Make sure that the data is of the proper type
								if(enumerator.Current.ReturnType == Identities.Boolean)
								{
									// ReturnType is checked again after ToValue because an Unknown
									// element may only report its real type once evaluated. The
									// cast relies on that check having passed.
									dblResult = ((bool)value2 || boolResult) ? -1 : 0;
								}
								else
								{
									// An Unknown element that turns out to be anything but Boolean
									// fails evaluation. This is a throw, not a recorded error as
									// in the constructor.
									throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: boolean");
								}
								break;

							// Other
							default:
								// Number, String and Date elements are not converted to true or
								// false here. They fail outright.
								throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: boolean");
						}

						// Short-circuit: the remaining elements and parameters are never
						// evaluated, so errors further along the list are not raised once a true
						// has been found.
						if(dblResult < 0)
						{
							return true;
						}
					}
				}
				else
				{
					// Process the value
					switch(Parameters[index].ReturnType)
					{
						// Boolean
						case Identities.Boolean:
							
							// Grab the Boolean value
							bool value1 = Parameters[index].ToBooleanValue();

							// Perform the or on this boolean
							dblResult = (value1 || boolResult) ? -1 : 0;
							break;

						// Unkown
						case Identities.Unknown:
							
							// Grab the value of the referenced data
							object value2 = Parameters[index].ToValue();

							// Make sure that the data is of the proper type
							if(Parameters[index].ReturnType == Identities.Boolean)
							{
								// As with collection elements, an Unknown parameter is checked
								// again after ToValue, and the bool cast depends on that check.
								dblResult = ((bool)value2 || boolResult) ? -1 : 0;
							}
							else
							{
								throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: boolean");
							}
							break;

						// Other
						default:
							throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: boolean");
					}

					// Short-circuit for a single parameter. Later parameters are not evaluated
					// once one is true.
					if(dblResult < 0)
					{
						return true;
					}
				}
			}

			// Return the accumulated value
			return boolResult;
		}

		#endregion

		#region ICalculatable Functions

		/// <summary>
		/// Determines the output data type of this Function
		/// </summary>
		public override Identities ReturnType
		{
			get
			{
				// Always Boolean, whatever the parameter types, so callers can type-check before
				// evaluating.
				return Identities.Boolean;
			}
		}

		/// <summary>
		/// Determines the number of parameters that could be supplied to this function.
		/// </summary>
		/// <remarks>
		/// Returning 0 indicates no parameters. 1 indicates 1 parameter or the first of
		/// an infinite amount. 2 indicates that any parameter after the first is an
		/// indefinite amount. 3 indicates that any parameter after the second is an in
		/// definite amount.
		/// </remarks>
		public override int ParameterDescriptionCount
		{
			get
			{
				return 1;
			}
		}

		/// <summary>
		/// Gets the parameter description
		/// </summary>
		/// <param name="index">
		/// The location for this function. Zero implies the first parameter, one implies
		/// the second.
		/// </param>
		/// <returns>
		/// Returns the parameter description for this specific place.
		/// </returns>
		public override string GetParameterDescriptionAt(int index)
		{
			return "OR(logical1, [logical2], ...)";
		}

		/// <summary>
		/// Determines whether this function is an aggregator.
		/// </summary>
		public override bool IsAggregator
		{
			get
			{
				// Marked as an aggregator because it walks collections and every parameter.
				return true;
			}
		}

		/// <summary>
		/// Function Descriptions
		/// </summary>
		public override string GetFunctionDescriptionAt(int index)
		{
			return "Returns true if any of its arguments is true.";
		}

		#endregion
	}
}
