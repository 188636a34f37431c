using System;
using System.Collections.Generic;

namespace Agora.Common.Calculon.Calculations
{
	/// <summary>
	/// Summary description for CalculationIdentity.
	/// </summary>
	public class CalculationIdentity : Calculatable
	{
		/// <summary>
		/// A literal or resolved reference holding one value. _type picks which backing field is
		/// current. The other fields keep stale or default values.
		/// </summary>
		private string _strValue;
		private DateTime _dtValue;
		private decimal _decValue;
		private Identities _type;
		/// <summary>
		/// Set when a quoted literal parsed as a date, so Display puts the quotes back.
		/// </summary>
		private bool _wasQuotedDate = false;
		private CalculationReference _reference;
		private bool _boolValue;
		/// <summary>
		/// When true, every value accessor forwards to _reference and _type is not consulted.
		/// </summary>
		private bool _isReference = false;

		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="CalculationIdentity"/> class.
		/// </summary>
		/// <param name="value">The value.</param>
		public CalculationIdentity(object value)
		{
			_strValue = value.ToString();
			// Determine if the value we are trying to
			// represent is a decimal - we don't need to
			// parse it - we know what it is
			if(value.GetType().Equals(typeof(decimal)))
			{
				// Known CLR types are stored directly without parsing. The checks use exact type
				// equality, so subclasses or boxed enums fall through to string parsing.
				_decValue = (decimal)value;
				_type = Identities.Number;
			}
			// Determine if the value we are trying to
			// represent is a double - we don't need to
			// parse it - we know what it is
			else if (value.GetType().Equals(typeof(Double)))
			{
				// The double to decimal conversion throws OverflowException for values outside
				// decimal range, and for NaN or infinity.
				_decValue = (decimal) ((Double) value);
				_type = Identities.Number;
			}
			// Determine if the value we are trying to
			// represent is a string - we don't need to
			// parse it - we know what it is
			else if(value.GetType().Equals(typeof(string)))
			{
				_strValue = (string)value;
				_type = Identities.String;
			}
			// Determine if the value we are trying to
			// represent is a date - we don't need to
			// parse it - we know what it is
			else if(value.GetType().Equals(typeof(DateTime)))
			{
				_dtValue = (DateTime)value;
				_type = Identities.Date;
			}
			// Determine if the value we are trying to
			// represent is a int - we don't need to
			// parse it - we know what it is
			else if(value.GetType().Equals(typeof(int)))
			{
				_decValue = (int)value;
				_type = Identities.Number;
			}
			// Determine if the value we are trying to
			// represent is a short - we don't need to
			// parse it - we know what it is
			else if(value.GetType().Equals(typeof(short)))
			{
				_decValue = (short)value;
				_type = Identities.Number;
			}
			// Determine if the value we are trying to
			// represent is a int - we don't need to
			// parse it - we know what it is
			else if(value.GetType().Equals(typeof(Int32)))
			{
				// Int32 is the same type as int, so this branch is never reached after the int
				// branch.
				_decValue = (Int32)value;
				_type = Identities.Number;
			}
			// Determine if the value we are trying to
			// represent is a long - we don't need to
			// parse it - we know what it is
			else if(value.GetType().Equals(typeof(long)))
			{
				_decValue = (long)value;
				_type = Identities.Number;
			}
			// Determine if the value we are trying to
			// represent is a bool - we don't need to
			// parse it - we know what it is
			else if (value.GetType().Equals(typeof (bool)))
			{
				_boolValue = (bool)value;
				_type = Identities.Boolean;
			}
			// None of the above - we don't know it's value
			// in this state.
			else
			{
				// Unrecognised types are parsed from their ToString text with no providers. A
				// value that is not a literal then throws UnknownReferenceException instead of
				// being looked up.
				Resolve(value.ToString(), null, null);
			}
		}
		/// <summary>
		/// Creates a new isntance for CalculationIdentity
		/// </summary>
		public CalculationIdentity(string value, ReferenceProviderList providers, Calculatable sender)
		{
			// A null value throws here, when Resolve reads its Length.
			Resolve(value, providers, sender);
		}
		/// <summary>
		/// Creates a new isntance for CalculationIdentity
		/// </summary>
		public CalculationIdentity()
		{

		}
		#endregion

		#region Set Value
			
		/// <summary>
		/// Sets the number.
		/// </summary>
		/// <param name="value">The value.</param>
		public void SetNumber(decimal value)
		{
			// The setters switch the stored type but do not clear _isReference. On a reference
			// instance the new value is hidden by the forwarding accessors.
			_decValue = value;
			_strValue = value.ToString();
			_type = Identities.Number;
		}
		/// <summary>
		/// Sets the string.
		/// </summary>
		/// <param name="value">The value.</param>
		public void SetString(string value)
		{
			_strValue = value;
			_type = Identities.String;
		}
		/// <summary>
		/// Sets the boolean.
		/// </summary>
		/// <param name="value">if set to <c>true</c> [value].</param>
		public void SetBoolean(bool value)
		{
			_boolValue = value;
			_strValue = value.ToString();
			_type = Identities.Boolean;
		}
		/// <summary>
		/// Sets the date time.
		/// </summary>
		/// <param name="value">The value.</param>
		public void SetDateTime(DateTime value)
		{
			_dtValue = value;
			_strValue = value.ToString();
			_type = Identities.Date;
		}
		#endregion

		#region Resolve

		/// <summary>
		/// Order of checks: empty string, quoted literal, bool, decimal, provider reference, then
		/// unquoted date. Example: "true" becomes Boolean and "12" becomes Number before any
		/// reference lookup, so a reference with such a name cannot be reached.
		/// </summary>
		private void Resolve(string value, ReferenceProviderList providers, Calculatable sender)
		{
			// Set the string value
			_strValue = value;

			// Check for an empty string - empty string constant (String - "")
			if(value.Length == 0)
			{
				// Empty String
				_type = Identities.String;
				// An empty input is an empty String constant, not an error.
				_strValue = value;
			}
				// Check for a string constant
			else if(value.StartsWith("\"") && value.EndsWith("\""))
			{
				// Strips only the outer quotes. A single lone quote character, with length 1,
				// would start and end with a quote and make Substring throw.
				_strValue = value.Substring(1, value.Length - 2);

				// Is this a quoted DateTime - if so we will show it as a quoted DateTime
				if(DateTime.TryParse(_strValue, out _dtValue))
				{
					// A quoted text that parses as a date becomes a Date, using the current
					// culture. Example: a quoted 2020-01-31 yields a Date, not a String.
					_type = Identities.Date;
					_wasQuotedDate = true;
				}
				else
				{
					_type = Identities.String;

					// Fix for literal inner quotes
					_strValue = _strValue.Replace("\\\"", "\"");

					// Fix for literal inner single quotes
					_strValue = _strValue.Replace("\\'", "'");
				}
			}
			// Check for a bool sitting in this parameter
			else if(bool.TryParse(value, out _boolValue))
			{
				// bool.TryParse ignores letter case and surrounding whitespace, so "TRUE" or "
				// false " also resolve here.
				_type = Identities.Boolean;
			}
				// Check for a numeric constant
			else if(decimal.TryParse(value, out _decValue))
			{
				// decimal.TryParse uses the current culture, so the decimal separator that is
				// accepted depends on the running machine.
				_type = Identities.Number;
			}
			// I would suspect that this value needs resolving
			else
			{
				if(providers != null)
				{
					bool foundReference = false;

					// Try the proivders
					_reference = providers.ResolveReference(value, ref foundReference, providers, sender);

					// Did we find a reference
					if(foundReference)
					{
						// Found it!
						_isReference = true;

						// _reference type could also be unknown, which means that the parameter is an expression
						_type = _reference.ReturnType;
						// A found reference wins over the date parse below. Its type may be
						// Unknown when the reference is an expression.
						return;
					}
				}

				// Check for a DataTime Constant
				if(DateTime.TryParse(value, out _dtValue))
				{
					// An unquoted date is tried only after reference lookup fails, or when no
					// providers were given.
					_type = Identities.Date;
				}
				// I have no idea how to resolve this parameter
				else
				{
					// Anything that is neither a literal, a reference nor a date stops
					// construction.
					throw new UnknownReferenceException(value);
				}
			}
		}
		#endregion

		#region ICalculatable Implementation

		/// <summary>
		/// Return the identity of this value
		/// </summary>
		public Identities ReturnType
		{
			get
			{
				// Check for a reference
				if(_isReference)
				{
					// Asked of the reference on each call rather than cached, because a
					// reference's type may only settle after evaluation.
					return _reference.ReturnType;
				}
				// Original Value
				else
				{
					return _type;
				}
			}
		}

		/// <summary>
		/// Display this value
		/// </summary>
		/// <returns></returns>
		public string Display()
		{
			// Is this a reference
			if(_isReference)
			{
				return _reference.Display();
			}

			// We must have a real value
			switch(_type)
			{
				case Identities.String:
					// Strings are shown requoted, but inner quotes are not escaped again, so the
					// displayed text may not parse back to the same value.
					return "\"" + _strValue + "\"";
				default:
					if(_wasQuotedDate)
					{
						return "\"" + _strValue + "\"";
					}
					else
					{
						// Numbers, booleans and unquoted dates show the original source text, not
						// a reformatted value.
						return _strValue;
					}
			}
		}

		/// <summary>
		/// Returns the value in the appropriate representation.
		/// </summary>
		/// <returns></returns>
		public object ToValue()
		{
			// Check for a reference
			if(_isReference)
			{
				switch(_reference.ReturnType)
				{
					case Identities.Boolean:
						return _reference.ToBooleanValue();
					case Identities.Date:
						return _reference.ToDateTimeValue();
					case Identities.Number:
						return _reference.ToNumberValue();
					case Identities.String:
						return _reference.ToStringValue();
					default:
						// Unknown reference types fall back to the reference's own ToValue.
						return _reference.ToValue();
				}
			}
			// We be original value
			else
			{
				switch(_type)
				{
					case Identities.String:
						return _strValue;
					case Identities.Number:
						return _decValue;
					case Identities.Date:
						return _dtValue;
					case Identities.Boolean:
						return _boolValue;
				}
			}
			// Reached only for a non-reference whose _type is Unknown, for example an instance
			// made with the empty constructor and never set.
			return null;
		}


		/// <summary>
		/// Returns the value in the appropriate representation.
		/// </summary>
		/// <returns></returns>
		public bool ToBooleanValue()
		{
			// Check for a reference
			if(_isReference)
			{
				return _reference.ToBooleanValue();
			}
			// We be original value
			else
			{
				switch(_type)
				{
					case Identities.Boolean:
						return _boolValue;
					case Identities.Number:
						// Numbers convert as nonzero meaning true. Example: 0 gives false and 0.5
						// gives true.
						return _decValue != 0;
					default:
						throw new Exception("Invalid Data Type");
				}
			}
		}
		/// <summary>
		/// Returns the value in the appropriate representation.
		/// </summary>
		/// <returns></returns>
		public decimal ToNumberValue()
		{
			// Check for a reference
			if(_isReference)
			{
				Identities booleanOrString = _reference.ReturnType;
				switch(booleanOrString)
				{
					case Identities.Boolean:
						// Booleans convert as 1 or 0, matching the non-reference branch below.
						return (_reference.ToBooleanValue()) ? 1 : 0;
					case Identities.String:
						// Referenced Date values are not rejected here and fall through to the
						// reference's ToNumberValue, unlike literal dates below.
						throw new Exception("Invalid Data Type");
					default:
						return _reference.ToNumberValue();
				}
			}
			// We be original value
			else
			{
				switch(_type)
				{
					case Identities.Boolean:
						return (_boolValue) ? 1 : 0;
					case Identities.String:
					case Identities.Date:
						throw new Exception("Invalid Data Type");
					default:
						return _decValue;
				}
			}
		}
		/// <summary>
		/// Returns the value in the appropriate representation.
		/// </summary>
		/// <returns></returns>
		public DateTime ToDateTimeValue()
		{
			// Check for a reference
			if(_isReference)
			{
				return _reference.ToDateTimeValue();
			}
			// We be original value
			else
			{
				// Returns the stored date whatever _type is. For a non-date literal this is
				// DateTime's default value.
				return _dtValue;
			}
		}

		/// <summary>
		/// Returns the value in the appropriate representation.
		/// </summary>
		/// <returns></returns>
		public string ToStringValue()
		{
			// Check for a reference
			if(_isReference)
			{
				return _reference.ToStringValue();
			}
			// We be original value
			else
			{
				switch(_type)
				{
					case Identities.Boolean:
						return _boolValue.ToString();
					case Identities.Date:
						// Dates are shown in short form under the current culture, so any time
						// part is dropped.
						return _dtValue.ToShortDateString();
					case Identities.Number:
						return _decValue.ToString();
					default:
						return _strValue;
				}

			}
		}

		/// <summary>
		/// Returns the parameters - we do not have any parameters, we are a value
		/// </summary>
		public List<Calculatable> Parameters
		{
			get
			{
				// A new empty list on every get. Adding to it has no effect, and the setter
				// discards its input.
				return new List<Calculatable>();
			}
			set
			{
			}
		}

		/// <summary>
		/// Is this a reference?
		/// </summary>
		public bool IsReference
		{
			get
			{
				return _isReference;
			}
		}

		/// <summary>
		/// Get's the contained reference
		/// </summary>
		public CalculationReference Reference
		{
			get
			{
				return _reference;
			}
		}

		/// <summary>
		/// Is this a reference a collection
		/// </summary>
		public bool IsCollection
		{
			get
			{
				// Only references can be collections. A literal never enumerates.
				return (_isReference && _reference.IsCollection);
			}
		}

		/// <summary>
		/// If this reference is actually a collection, this gets the collection that 
		/// this references is holding
		/// </summary>
		public Calculatable[] Collection
		{
			get
			{
				if(_isReference)
				{
					return _reference.Collection;
				}
				throw new Exception("The method or operation is not implemented.");
			}
		}
		
		/// <summary>
		/// Gets the enumerator.
		/// </summary>
		/// <returns></returns>
		public IEnumeratorCalculon<Calculatable> GetEnumerator()
		{
			if(_isReference)
			{
				return _reference.GetEnumerator();
			}
			throw new Exception("The method or operation is not implemented.");
		}
		
		/// <summary>
		/// Gets the size of the get enumerator.
		/// </summary>
		public int GetEnumeratorSize
		{
			get
			{
				if(_isReference)
				{
					return _reference.GetEnumeratorSize;
				}
				throw new Exception("The method or operation is not implemented.");
			}
		}

		/// <summary>
		/// Gets a value indicating whether this instance is number value.
		/// </summary>
		/// <value>
		/// 	<c>true</c> if this instance is number value; otherwise, <c>false</c>.
		/// </value>
		public bool IsNumberValue
		{
			get
			{
				return (_type == Identities.Number);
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
		public int ParameterDescriptionCount
		{
			get
			{
				return 0;
			}
		}

		/// <summary>
		/// Gets the parameter description
		/// </summary>
		/// <param name="index">The index.</param>
		/// <returns></returns>
		public string GetParameterDescriptionAt(int index)
		{
			throw new Exception("The method or operation is not implemented.");
		}

		/// <summary>
		/// Is this a calculon volatile function
		/// </summary>
		public bool IsVolatile
		{
			get
			{
				return false;
			}
		}
		/// <summary>
		/// Determines whether this is an aggregator.
		/// </summary>
		public bool IsAggregator
		{
			get
			{
				return false;
			}
		}
		/// <summary>
		/// Identities this instance.
		/// </summary>
		public bool IsIdentity
		{
			get
			{
				return true;
			}
		}
		/// <summary>
		/// This provides the ability for certain functions to hide calculations within their reference.
		/// </summary>
		/// <remarks>
		/// This is solely used for the Subtotal function.
		/// </remarks>
		public bool IgnoreHiddenValues
		{
			get
			{
				// Always false for literals. The setter is ignored unless this wraps a reference.
				return (_isReference && _reference.IgnoreHiddenValues);
			}
			set
			{
				if(_isReference)
				{
					_reference.IgnoreHiddenValues = value;
				}
			}
		}

		#endregion	
	}
}
