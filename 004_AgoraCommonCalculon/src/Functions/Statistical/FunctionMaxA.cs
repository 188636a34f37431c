using System;
using System.Collections.Generic;

namespace Agora.Common.Calculon.Functions.Statistical
{
	/// <summary>
	/// Summary description for FunctionMaxA.
	/// Determines the maximum value of the provided parameter(s)
	/// of a single data type.
	/// </summary>
	internal class FunctionMaxA : FunctionBase
	{
		/// <summary>
		/// Name shown by Display and used in parameter exceptions.
		/// </summary>
		private const string _functionName = "MAXA";
		/// <summary>
		/// Never set in this class, so the null branch for mixed mode below is not taken.
		/// </summary>
		private bool _isNoNonEmptyCollectionsDetected;
		/// <summary>
		/// Reset at the start of each evaluation. Once set during it, it forces a numeric result.
		/// </summary>
		private bool _isMixedDataTypeMode = false;
		/// <summary>
		/// Known only after ToValue has run. Before that, ReturnType reports Unknown.
		/// </summary>
		private Identities _resultDataType = Identities.Unknown;

		#region Constructors

		/// <summary>
		/// Creates a new instance of MaxA
		/// </summary>
		internal FunctionMaxA(List<Calculatable> parameters, ReferenceProviderList providers)
		{
			// Initialize parameters and perform validation
			Parameters = parameters;
			Validate(providers);
		}
		/// <summary>
		/// Creates a new instance of MaxA
		/// </summary>
		public FunctionMaxA(string parameters, ReferenceProviderList providers)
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

			// Ensure all types are the same between parameters
			Identities dataTypeSameCheck = Identities.Unknown;

			// Walk through the parameter list
			for(int index = 0; index < Parameters.Count; index++)
			{
				// Get the first data type
				if(dataTypeSameCheck == Identities.Unknown)
				{
					// The first non-Unknown parameter type becomes the reference. Unknown
					// parameters are skipped here because their type settles later.
					dataTypeSameCheck = Parameters[index].ReturnType;
				}

				// Check for any non matching parameter data type
				if(!(Parameters[index].ReturnType == dataTypeSameCheck)
					&& !(Parameters[index].ReturnType == Identities.Unknown))
				{
					// Recorded on the provider list rather than thrown. Evaluation still runs and
					// switches to mixed mode if types differ.
					providers.AddException(new InvalidFunctionParameterException(_functionName, "All parameters must be of the same type"));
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
			// Variable Declarations
			_isMixedDataTypeMode = false;

			// A basic variable
			object value;
			// Holds the data type the result is reported as. It is taken from the first collection
			// or the first typed value.
			Identities type = Identities.Unknown;

			// Number
			decimal	maxNumberValue = 0;
			decimal numberValue = 0;
			bool atLeastOneNumberValueDetected = false;

			// String
			string maxStringValue = "";
			string stringValue = "";
			bool atLeastOneStringValueDetected = false;

			// DateTime
			DateTime maxDateTimeValue = DateTime.MaxValue;
			// This start value is always overwritten by the first date found, so it never affects
			// the result.
			DateTime dateTimeValue = DateTime.MaxValue;
			bool atLeastOneDateTimeValueDetected = false;

			// Bool
			bool maxBooleanValue = false;
			bool booleanValue = false;
			bool atLeastOneBooleanValueDetected = false;
			
			// Walk through the parameter list
			for(int index = 0; index < Parameters.Count; index++)
			{
				// Is this parameter a collection of values?
				if(Parameters[index].IsCollection)
				{
					// Grab the number type
					type = (type == Identities.Unknown) ? Parameters[index].ReturnType : type;

					// Get the Enumerator for it
					IEnumeratorCalculon<Calculatable> enumerator = Parameters[index].GetEnumerator();
					
					// Walk through the enumarator
					while(enumerator.MoveNext())
					{
						// Blanks are ignored
						if((enumerator.Current as CalculationReference).IsEmpty)
						{
							continue;
						}

						// Mixed Data Type Mode
						if(!_isMixedDataTypeMode)
						{
							// Get the first data type
							if(type == Identities.Unknown)
							{
								type = enumerator.Current.ReturnType;
							}

							// Check for any non matching parameter data type
							if(!(enumerator.Current.ReturnType == type)
								&& !(enumerator.Current.ReturnType == Identities.Unknown))
							{
								// A second non-Unknown type switches to mixed mode, where the
								// result becomes the numeric maximum only.
								_isMixedDataTypeMode = true;
							} 
						}



						// Process the value
						switch(enumerator.Current.ReturnType)
						{
							// Number
							case Identities.Number:
								numberValue = enumerator.Current.ToNumberValue();
								if(!atLeastOneNumberValueDetected)
								{
									maxNumberValue = numberValue;
									atLeastOneNumberValueDetected = true;
								}
								else
								{
									if(numberValue > maxNumberValue)
									{
										maxNumberValue = numberValue;
									}
								}
								break;

							// String
							case Identities.String:
								stringValue = enumerator.Current.ToStringValue();
								if(!atLeastOneStringValueDetected)
								{
									maxStringValue = stringValue;
									atLeastOneStringValueDetected = true;
								}
								else
								{
									// String.Compare uses the current culture and is
									// case-sensitive. Example: "b" beats "a", and the result can
									// vary by culture.
									if(String.Compare(stringValue, maxStringValue) > 0)
									{
										maxStringValue = stringValue;
									}
								}
								break;

							// DateTime
							case Identities.Date:
								dateTimeValue = enumerator.Current.ToDateTimeValue();
								if(!atLeastOneDateTimeValueDetected)
								{
									maxDateTimeValue = dateTimeValue;
									atLeastOneDateTimeValueDetected = true;
								}
								else
								{
									if(dateTimeValue > maxDateTimeValue)
									{
										maxDateTimeValue = dateTimeValue;
									}
								}
								break;

							// Bool
							case Identities.Boolean:
								booleanValue = enumerator.Current.ToBooleanValue();
								if(!atLeastOneBooleanValueDetected)
								{
									maxBooleanValue = booleanValue;
									atLeastOneBooleanValueDetected = true;
								}
								else
								{
									// Boolean maximum means true once any true has been seen.
									// Example: false, true, false gives true.
									if(booleanValue)
									{
										maxBooleanValue = booleanValue;
									}
								}
								break;

							// Unkown
							case Identities.Unknown:
								// The element is evaluated first so its real type is known before
								// the type check and the casts below.
								value = enumerator.Current.ToValue();

								// Mixed Data Type Mode
								if(!_isMixedDataTypeMode)
								{
									// Get the first data type
									if(type == Identities.Unknown)
									{
										type = enumerator.Current.ReturnType;
									}

									// Check for any non matching parameter data type
									if(!(enumerator.Current.ReturnType == type)
										&& !(enumerator.Current.ReturnType == Identities.Unknown))
									{
										_isMixedDataTypeMode = true;
									} 
								}

								// Process the value
								switch(enumerator.Current.ReturnType)
								{
									// Number
									case Identities.Number:
										numberValue  = (decimal)value;
										if(!atLeastOneNumberValueDetected)
										{
											maxNumberValue = numberValue;
											atLeastOneNumberValueDetected = true;
										}
										else
										{
											if(numberValue > maxNumberValue)
											{
												maxNumberValue = numberValue;
											}
										}
										break;
									// String
									case Identities.String:
										stringValue = (string)value;
										if(!atLeastOneStringValueDetected)
										{
											maxStringValue = stringValue;
											atLeastOneStringValueDetected = true;
										}
										else
										{
											if(String.Compare(stringValue, maxStringValue) > 0)
											{
												maxStringValue = stringValue;
											}
										}
										break;

									// DateTime
									case Identities.Date:
										dateTimeValue = (DateTime)value;
										if(!atLeastOneDateTimeValueDetected)
										{
											maxDateTimeValue = dateTimeValue;
											atLeastOneDateTimeValueDetected = true;
										}
										else
										{
											if(dateTimeValue > maxDateTimeValue)
											{
												maxDateTimeValue = dateTimeValue;
											}
										}
										break;

									// Bool
									case Identities.Boolean:
										booleanValue = (bool)value;
										if(!atLeastOneBooleanValueDetected)
										{
											maxBooleanValue = booleanValue;
											atLeastOneBooleanValueDetected = true;
										}
										else
										{
											if(booleanValue)
											{
												maxBooleanValue = booleanValue;
											}
										}
										break;

									// Yikes
									case Identities.Unknown:
									default:
										// An element still Unknown after evaluation is treated as
										// an internal fault and aborts the calculation.
										throw new Exception("Internal error");
								}
								break;

								// Yikes
							default:
								// Any type outside the five known ones aborts the calculation.
								throw new Exception("Internal error");
						}
					}
				}
				else
				{
					// If reference blanks are ignored
					if(Parameters[index].IsReference && (Parameters[index].IsReference && !(Parameters[index] as Agora.Common.Calculon.Calculations.CalculationIdentity).Reference.IsEmpty) == false)
					{
						continue;
					}

					// Mixed Data Type Mode
					if(!_isMixedDataTypeMode)
					{
						// Get the first data type
						if(type == Identities.Unknown)
						{
							type = Parameters[index].ReturnType;
						}

						// Check for any non matching parameter data type
						if(!(Parameters[index].ReturnType == type)
							&& !(Parameters[index].ReturnType == Identities.Unknown))
						{
							_isMixedDataTypeMode = true;
						} 
					}

					// Process the value
					switch(Parameters[index].ReturnType)
					{
							// Number
						case Identities.Number:
							numberValue = Parameters[index].ToNumberValue();
							if(!atLeastOneNumberValueDetected)
							{
								maxNumberValue = numberValue;
								atLeastOneNumberValueDetected = true;
							}
							else
							{
								if(numberValue > maxNumberValue)
								{
									maxNumberValue = numberValue;
								}
							}
							break;

							// String
						case Identities.String:
							stringValue = Parameters[index].ToStringValue();
							if(!atLeastOneStringValueDetected)
							{
								maxStringValue = stringValue;
								atLeastOneStringValueDetected = true;
							}
							else
							{
								if(String.Compare(stringValue, maxStringValue) > 0)
								{
									maxStringValue = stringValue;
								}
							}
							break;

							// DateTime
						case Identities.Date:
							dateTimeValue = Parameters[index].ToDateTimeValue();
							if(!atLeastOneDateTimeValueDetected)
							{
								maxDateTimeValue = dateTimeValue;
								atLeastOneDateTimeValueDetected = true;
							}
							else
							{
								if(dateTimeValue > maxDateTimeValue)
								{
									maxDateTimeValue = dateTimeValue;
								}
							}
							break;

							// Bool
						case Identities.Boolean:
							booleanValue = Parameters[index].ToBooleanValue();
							if(!atLeastOneBooleanValueDetected)
							{
								maxBooleanValue = booleanValue;
								atLeastOneBooleanValueDetected = true;
							}
							else
							{
								if(booleanValue)
								{
									maxBooleanValue = booleanValue;
								}
							}
							break;

							// Unkown
						case Identities.Unknown:
							// The parameter is evaluated first so its resolved type can be checked
							// before the casts below.
							value = Parameters[index].ToValue();

							// Mixed Data Type Mode
							if(!_isMixedDataTypeMode)
							{
								// Get the first data type
								if(type == Identities.Unknown)
								{
									type = Parameters[index].ReturnType;
								}

								// Check for any non matching parameter data type
								if(!(Parameters[index].ReturnType == type)
									&& !(Parameters[index].ReturnType == Identities.Unknown))
								{
									_isMixedDataTypeMode = true;
								} 
							}

							// Process the value
							switch(Parameters[index].ReturnType)
							{
								// Number
								case Identities.Number:
									numberValue  = (decimal)value;
									if(!atLeastOneNumberValueDetected)
									{
										maxNumberValue = numberValue;
										atLeastOneNumberValueDetected = true;
									}
									else
									{
										if(numberValue > maxNumberValue)
										{
											maxNumberValue = numberValue;
										}
									}
									break;
								// String
								case Identities.String:
									stringValue = (string)value;
									if(!atLeastOneStringValueDetected)
									{
										maxStringValue = stringValue;
										atLeastOneStringValueDetected = true;
									}
									else
									{
										if(String.Compare(stringValue, maxStringValue) > 0)
										{
											maxStringValue = stringValue;
										}
									}
									break;

								// DateTime
								case Identities.Date:
									dateTimeValue = (DateTime)value;
									if(!atLeastOneDateTimeValueDetected)
									{
										maxDateTimeValue = dateTimeValue;
										atLeastOneDateTimeValueDetected = true;
									}
									else
									{
										if(dateTimeValue > maxDateTimeValue)
										{
											maxDateTimeValue = dateTimeValue;
										}
									}
									break;

								// Bool
								case Identities.Boolean:
									booleanValue = (bool)value;
									if(!atLeastOneBooleanValueDetected)
									{
										maxBooleanValue = booleanValue;
										atLeastOneBooleanValueDetected = true;
									}
									else
									{
										if(booleanValue)
										{
											maxBooleanValue = booleanValue;
										}
									}
									break;

								// Yikes
								case Identities.Unknown:
								default:
									throw new Exception("Internal error");
							}
							break;

							// Yikes
						default:
							throw new Exception("Internal error");
					}
				}
			}
			// If we were in mixed data mode, then the result is a number
			if(_isMixedDataTypeMode)
			{
				_resultDataType = Identities.Number;

				// Boolean Handling
				if(_isNoNonEmptyCollectionsDetected)
				{
					return null;
				}
				else
				{
					// Mixed types reduce to the numeric maximum. With no numbers it gives 0.0,
					// meaning zero at scale 1.
					return (!atLeastOneNumberValueDetected) ? new decimal(0, 0, 0, false, 1) : (object) maxNumberValue;
				}
			}
			else
			{
				switch(type)
				{
					// Number
					case Identities.Number:
						_resultDataType = Identities.Number;
						// Single-type mode returns null when no value of that type was found, for
						// example only blanks.
						return (atLeastOneNumberValueDetected) ? (object)maxNumberValue : null;

					// String
					case Identities.String:
						_resultDataType = Identities.String;
						return (atLeastOneStringValueDetected) ? (object) maxStringValue : null;

					// Date
					case Identities.Date:
						_resultDataType = Identities.Date;
						return (atLeastOneDateTimeValueDetected) ? (object) maxDateTimeValue : null;
					
					// Boolean
					case Identities.Boolean:
						_resultDataType = Identities.Boolean;
						return (atLeastOneBooleanValueDetected) ? (object) maxBooleanValue : null;

					// If not String, Number, Date, Boolean then nonsense, return null
					case Identities.Unknown:
					default:
						_resultDataType = Identities.Unknown;
						// Only Unknown values, or no typed values at all, give null with an
						// Unknown result type.
						return null;
				}
			}
		}

		/// <summary>
		/// Converts the value of this instance to a System.Decimal object equivalent.
		/// </summary>
		public override decimal ToNumberValue()
		{
			// Throws when ToValue returns null or a non-decimal, for example the maximum of a Date
			// collection.
			return (decimal)ToValue();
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
				// Reflects the last ToValue call. It is Unknown before any evaluation.
				return _resultDataType;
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
			return "MAXA(value1, [value2], ...)";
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
			return "Returns the maximum value of arguments of a single data type.";
		}

		#endregion
	}
}
