using System;
using System.Collections.Generic;

namespace Agora.Common.Calculon.Functions.Statistical
{
	/// <summary>
	/// Summary description for FunctionMax.
	/// </summary>
	internal class FunctionMax : FunctionBase
	{
		/// <summary>
		/// Name shown by Display and used in parameter exceptions.
		/// </summary>
		private const string _functionName = "MAX";
		/// <summary>
		/// The internal constructor presets this to true with a Number type. The string constructor
		/// resolves the type lazily on first ReturnType or ToValue.
		/// </summary>
		private bool _isDataTypeResolved;
		/// <summary>
		/// When every parameter is a collection of one known type, evaluation is handed to
		/// FunctionMaxA so non-numeric maxima work.
		/// </summary>
		private bool _isFixedDataTypeCollectionMode;
		/// <summary>
		/// Same rule as in SUM: only empty collections seen means ToValue gives null. It is not
		/// reset between evaluations.
		/// </summary>
		private bool _isNoNonEmptyCollectionsDetected;
		private bool _isSubtotalMode;
		/// <summary>
		/// Stays null on the internal constructor, where fixed-type collection mode is never
		/// entered.
		/// </summary>
		private ReferenceProviderList _providers;
		private Identities _dataType = Identities.Unknown;

		#region Constructors

		/// <summary>
		/// Creates a new instance of Max
		/// </summary>
		internal FunctionMax(List<Calculatable> parameters, ReferenceProviderList providers)
		{
			// Initialize parameters and perform validation
			Parameters = parameters;
			// Subtotal mode, which skips parameters flagged to ignore hidden values, is on only
			// for the internal list constructor.
			_isSubtotalMode = true;
			Validate(providers);
			_isDataTypeResolved = true;
			_isFixedDataTypeCollectionMode = false;
			_dataType = Identities.Number;
		}
		/// <summary>
		/// Creates a new instance of Max
		/// </summary>
		public FunctionMax(string parameters, ReferenceProviderList providers)
		{
			ResolveParameters(parameters, providers);
			_providers = providers;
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
			// Resolve ReturnType
			if(!_isDataTypeResolved)
			{
				ResolveDataType();
			}

			// Fixed Data Type Collection Mode
			if(_isFixedDataTypeCollectionMode)
			{
				// A fresh FunctionMaxA is built on every evaluation, and its result type replaces
				// _dataType, so ReturnType may change after ToValue.
				Calculatable calculatable = new FunctionMaxA(Parameters, _providers);
				object value = calculatable.ToValue();

				// Fix return type
				_dataType = calculatable.ReturnType;
				return value;
			}

			// Normal Mode
			else
			{
				decimal decResult = ToNumberValue();
				// Null when only empty collections were seen. Otherwise it is the numeric maximum,
				// or 0.0 when nothing counted.
				return (_isNoNonEmptyCollectionsDetected) ? null : (object)decResult;
			}
		}

		/// <summary>
		/// Converts the value of this instance to a System.Decimal object equivalent.
		/// </summary>
		public override decimal ToNumberValue()
		{
			// Starts at decimal.MinValue, the lowest decimal, so the first real number replaces
			// it.
			decimal decResult = new decimal(-1, -1, -1, true, 0);
			bool atLeastOneValueDetected = false;
			bool atLeastOneCollectionDetected = false;		
			bool atLeastOneNumberDetected = false;
					
			// Walk through the parameter list
			for(int index = 0; index < Parameters.Count; index++)
			{
				// Is this parameter a collection of values?
				if(Parameters[index].IsCollection)
				{
					// Get the Enumerator for it
					IEnumeratorCalculon<Calculatable> enumerator = Parameters[index].GetEnumerator();

					// Check for an empty array
					if(!atLeastOneCollectionDetected && !atLeastOneNumberDetected && Parameters[index].GetEnumeratorSize == 0)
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

						// Blanks are ignored
						if((enumerator.Current as CalculationReference).IsEmpty)
						{
							continue;
						}

						// Process the value
						switch(Parameters[index].ReturnType)
						{
							// Number
							case Identities.Number:
								if(enumerator.Current.ToNumberValue() > decResult)
								{
									// The value is read twice. The flag is set only when a value
									// beats the running maximum.
									decResult = enumerator.Current.ToNumberValue();
									atLeastOneValueDetected = true;
								}
								break;

							// Unkown
							case Identities.Unknown:
								object value = enumerator.Current.ToValue();
								// Unknown values count only if they report Number after
								// evaluation. Other types are skipped silently.
								if(enumerator.Current.ReturnType == Identities.Number  && (decimal)value > decResult)
								{
									decResult = (decimal)value;
									atLeastOneValueDetected = true;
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
						continue;
					}

					// If reference blanks are ignored
					if(Parameters[index].IsReference && (Parameters[index].IsReference && !(Parameters[index] as Agora.Common.Calculon.Calculations.CalculationIdentity).Reference.IsEmpty) == false)
					{
						continue;
					}

					// Process the value
					switch(Parameters[index].ReturnType)
					{
						// Number
						case Identities.Number:
							atLeastOneNumberDetected = true;
							_isNoNonEmptyCollectionsDetected = false;
							if(Parameters[index].ToNumberValue() > decResult)
							{
								decResult = Parameters[index].ToNumberValue();
								atLeastOneValueDetected = true;
							}
							break;
						// Unkown
						case Identities.Unknown:
							object value = Parameters[index].ToValue();
							if(Parameters[index].ReturnType == Identities.Number && (decimal)value > decResult)
							{
								atLeastOneNumberDetected = true;
								_isNoNonEmptyCollectionsDetected = false;
								decResult = (decimal)value;
								atLeastOneValueDetected = true;
							}
							break;
					}
				}
			}

			// The min value is not until after the iteration is complete
			if(atLeastOneValueDetected == false)
			{
				// Zero with scale 1, so the result shows as 0.0. Example: MAX over only blanks or
				// only text gives 0.0.
				decResult = new decimal(0, 0, 0, false, 1);
			}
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
				// Resolve ReturnType
				if(!_isDataTypeResolved)
				{
					// The type is resolved lazily, so asking ReturnType before evaluation already
					// fixes the mode choice.
					ResolveDataType();
				}

				// Return ReturnType
				return _dataType;
			}
		}


		/// <summary>
		/// Resolves the data type.
		/// </summary>
		private void ResolveDataType()
		{
			// Begin with Fixed Data Type Collection Mode on
			_isFixedDataTypeCollectionMode = true;

			// Determine if the parameters are collections
			Identities dataTypeCollection = Identities.Unknown;

			// Fixed-type mode requires every parameter to be a collection sharing the first one's
			// type, with that type not Unknown. Example: two Date ranges go to MAXA, while a Date
			// range plus a literal uses numeric MAX.
			for(int index = 0; index < Parameters.Count; index++)
			{
				// The first parameter is not a collection. Not a fixed data type collection
				if(!Parameters[index].IsCollection)
				{
					_isFixedDataTypeCollectionMode = false;
					break;
				}
				else
				{
					if(index == 0)
					{
						dataTypeCollection = Parameters[index].ReturnType;
						if(Parameters[index].ReturnType == Identities.Unknown)
						{
							_isFixedDataTypeCollectionMode = false;
							break;
						}
						else
						{
							continue;
						}
					}
					else
					{
						if(Parameters[index].ReturnType != dataTypeCollection)
						{
							_isFixedDataTypeCollectionMode = false;
							break;
						}
					}
				}
			}

			// ReturnType is the dataTypeCollection or Number
			_dataType = (_isFixedDataTypeCollectionMode) ? dataTypeCollection : Identities.Number;
			// Resolved only once. Later changes to the parameter types are not picked up.
			_isDataTypeResolved = true;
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
				// 2 means parameters after the first repeat, with the two descriptions below.
				return 2;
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
			switch(index)
			{
				case 1:
					return "MAX(FixedDataTypeCollection1, [FixedDataTypeCollection2], ...)";
				default:
					return "MAX(number1, [number2], ...)";
			}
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
			switch(index)
			{
				case 1:
					return "Returns the maximum value in a collection of a fixed data type.";
				default:
					return "Returns the maximum number.";
			}
		}

		#endregion
	}
}
