using System;
using System.Collections;
using System.ComponentModel;
using System.Globalization;
using LansaRio.Common.Util.Error;

namespace LansaRio.Common.Util.Converter
{
	/// <summary>
	/// A type converter that enables conversion of value types to and from displayable strings 
	/// using a IDictionary. It will (by default) deliver these strings for use in drop-down lists 
	/// in the UI by the ValueListType of StandardValueLists.
	/// </summary>
	public class ValueListConverter : EnhancedTypeConverter
	{ 
		/// <summary>The dictonary containing the values.</summary>
		private IDictionary _valueList;
 
		/// <summary>Private constructor.</summary>
		private ValueListConverter(IDictionary valueList, Type valueType) : 
				base(valueType)
		{
			ArgumentHelper.CheckNotNull("valueList", valueList);				           
			_valueList = valueList;	
		}

		/// <summary>
		/// Converbs from the enhanced type (a string) to a value type.
		/// <para>Handy for 'converting' from a string to a value type</para>
		/// <para><b>Example:</b> When a UI converts a string back into a value type.</para>
		/// </summary>
		public override object ConvertFrom(ITypeDescriptorContext context, 
				CultureInfo culture, object value)
		{
			// Lookup is by key, so the incoming display string must match a key exactly; a key
			// mapped to a null value is also reported as a failed conversion.
			object answer = _valueList[value];
			if (answer == null)
			{
				throw new ConvertFromException(value, _valueList);
			}
			return answer;
		}
 
		/// <summary>
		/// Converbs from the value type to a enhanced type (a string)
		/// <para>Handy for 'converting' from a value type to a string</para>
		/// <para><b>Example:</b> When a UI converts a value type to a string.</para>
		/// </summary>
		public override object ConvertTo(ITypeDescriptorContext context, 
				CultureInfo culture, object value, Type destinationType)
		{
			// Null converts to null instead of failing the lookup.
			if (value == null)
			{
				return null;
			}			
			// Reverse lookup is a linear scan and returns the first key whose value matches; with
			// duplicate values, which key wins depends on the dictionary's order.
			foreach (DictionaryEntry de in _valueList)
			{
				// A null value in the dictionary would make this call throw, so values used here
				// must be non-null.
				if (de.Value.Equals(value)) { return de.Key; }
			}
			throw new NotSupportedException("Failed to convert display string '" 
					+ value +"' to an internal value");
		}
 
		/// <summary>
		/// Converts from the valuelist to standardvalues for drop down list.
		/// </summary>	
		public override StandardValuesCollection GetStandardValues(
				ITypeDescriptorContext context)
		{
			// The drop-down lists the dictionary values, while ConvertFrom expects keys.
			return new StandardValuesCollection(_valueList.Values);
		}
 
		/// <summary>This valuelist is strict; only these values are legal.</summary>		
		public override bool GetStandardValuesExclusive(
				ITypeDescriptorContext context)
		{
			return true;
		}

		/// <summary>This type converter does support standred values.</summary>
		/// <inheritdoc/>
		public override bool GetStandardValuesSupported(
				ITypeDescriptorContext context)
		{
			return true;
		}
 
		/// <summary>
		/// Factory method to create an instance of ValueListConverter.
		/// <para>This will check that all the values in the dictionary are 
		/// of the same type... if not ... a MixedValueListException is thrown.</para>	
		/// </summary>
		public static ValueListConverter CreateConverter(IDictionary valueList)
		{
			ArgumentHelper.CheckNotNull("dictionary", valueList);
			if (valueList.Count == 0)
			{
				// An empty list cannot reveal a value type, so string is used.
				return new ValueListConverter(valueList, typeof(string));
			}
			Type valueType = null;
			foreach (object o in valueList.Values)
			{
				// Null values are skipped when inferring the type; if every value is null,
				// valueType stays null.
				if (o != null)
				{
					Type currentType= o.GetType();
					// Values must all share one exact runtime type, so a subclass value counts as
					// mixed.
					if ((valueType != null) && (currentType != valueType))
					{
						throw new MixedValueListException(valueList, currentType, valueType);
					}
					valueType = currentType;
				}
			}
			// The input is copied into a LinkedDictionary, so later changes to the caller's
			// dictionary do not reach the converter.
			LinkedDictionary d = new LinkedDictionary(valueList);
			return new ValueListConverter(d, valueType);
		}
	}
}
