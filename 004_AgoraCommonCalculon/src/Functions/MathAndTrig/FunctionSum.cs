using System;
using System.Collections.Generic;

namespace Agora.Common.Calculon.Functions.MathAndTrig
{
	/// <summary>
	/// Summary description for FunctionSum.
	/// </summary>
	internal class FunctionSum : FunctionBase
	{
		/// <summary>
		/// Name shown by Display and used in parameter exceptions.
		/// </summary>
		private const string _functionName = "SUM";
		/// <summary>
		/// Set when only empty collections have been seen. ToValue then returns null rather than 0.
		/// It is recomputed by each ToNumberValue call but is never reset at its start.
		/// </summary>
		private bool _isNoNonEmptyCollectionsDetected;
		/// <summary>
		/// True only when built through the internal list constructor. In that mode, non-collection
		/// parameters flagged to ignore hidden values are skipped.
		/// </summary>
		private bool _isSubtotalMode = false;

		#region Constructors

		/// <summary>
		/// Creates a new instance of Sum
		/// </summary>
		internal FunctionSum(List<Calculatable> parameters, ReferenceProviderList providers)
		{
			// Initilize parameters and prompt for validation
			Parameters = parameters;
			// Subtotal mode is switched on only for this constructor. The string constructor
			// leaves it false, so hidden values are always summed there.
			_isSubtotalMode = true;
			Validate(providers);
		}
		/// <summary>
		/// Creates a new instance of Sum
		/// </summary>
		public FunctionSum(string parameters, ReferenceProviderList providers)
		{
			ResolveParameters(parameters, providers);
			Validate(providers);
		}
		private void Validate(ReferenceProviderList providers)
		{
			// Check for the type of the parameters
			if(Parameters.Count == 0)
			{
				throw new InvalidFunctionParameterException(_functionName, "Requires 1 or more parameters");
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
			decimal decResult = ToNumberValue();
			// A sum made only from empty collections yields null, not zero. Example: SUM over one
			// empty range gives null, while SUM(0) gives 0.
			return (_isNoNonEmptyCollectionsDetected) ? null : (object)decResult;
		}

		/// <summary>
		/// Converts the value of this instance to a System.Decimal object equivalent.
		/// </summary>
		public override decimal ToNumberValue()
		{
			decimal decResult = 0;
			// Once a non-empty collection or a summed scalar argument has been seen, a later empty
			// collection cannot turn the null-result flag back on.
			bool atLeastOneCollectionDetected = false;

			// Walk through the parameter list
			for(int index = 0; index < Parameters.Count; index++)
			{

				// Is this parameter a collection of values?
				if(Parameters[index].IsCollection)
				{
					// Get the Enumerator for it
					IEnumeratorCalculon<Calculatable> enumerator = Parameters[index].GetEnumerator();

					// Check for an empty array
					if(!atLeastOneCollectionDetected && Parameters[index].GetEnumeratorSize == 0)
					{
						// Empty array only
						_isNoNonEmptyCollectionsDetected = true;
					}

					// Walk through the enumarator
					while(enumerator.MoveNext())
					{
						// Indicate that at least one collection was detected
						atLeastOneCollectionDetected = true;

						// No non-empty collection detected
						_isNoNonEmptyCollectionsDetected = false;

						// Process the value
						switch(enumerator.Current.ReturnType)
						{
							// Number
							case Identities.Number:
								// Only Number and Unknown elements are added. String, Date and
								// Boolean elements are silently skipped, with no error.
								decResult += enumerator.Current.ToNumberValue();
								break;
							// Unkown
							case Identities.Unknown:
								object value = enumerator.Current.ToValue();
								// An Unknown element is added only if it reports Number after
								// being evaluated. Any other resolved type is ignored.
								if(enumerator.Current.ReturnType == Identities.Number)
								{
									decResult += (decimal) value;
								}
								break;
						}
					}
				}
				else
				{
					// Subtotal Exclusion
					if(_isSubtotalMode && Parameters[index].IgnoreHiddenValues)
					{
						// Hidden values are skipped only for non-collection parameters. Collection
						// elements are always summed.
						continue;
					}

					// A scalar argument means the result is not made only from empty collections
					atLeastOneCollectionDetected = true;
					_isNoNonEmptyCollectionsDetected = false;

					// Process the value
					switch(Parameters[index].ReturnType)
					{
						// Number
						case Identities.Number:
							decResult += Parameters[index].ToNumberValue();
							break;
						// Unkown
						case Identities.Unknown:
							object value = Parameters[index].ToValue();
							if(Parameters[index].ReturnType == Identities.Number)
							{
								// The decimal cast depends on the ReturnType check just above
								// reporting Number after ToValue.
								decResult += (decimal)value;
							}
							break;

					}
				}
			}

			// Return the accumulated value
			return decResult;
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
				return Identities.Number;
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
			return "SUM(number1, [number2], ...)";
		}
		/// <summary>
		/// Determines whether this function is an aggregator.
		/// </summary>
		public override bool IsAggregator
		{
			get
			{
				return true;
			}
		}

		/// <summary>
		/// Function Descriptions
		/// </summary>
		public override string GetFunctionDescriptionAt(int index)
		{
			return "Adds numeric arguments.";
		}

		#endregion
	}
}
