/*
 * Turns a configurable marker string into null and null back into that marker. All other values go
 * to the wrapped converter through the base LinkedConverter.
 */
using System;
using System.ComponentModel;
using System.Globalization;

namespace LansaRio.Common.Util.Converter
{
	/// <summary>
	/// Summary description for NullStringConverter.
	/// </summary>
	public class NullStringConverter : LinkedConverter
	{
		private string _nullString = string.Empty;

		public NullStringConverter( EnhancedTypeConverter converter ) : base( converter )
		{}
        
		public NullStringConverter( Type convertibleType, TypeConverter converter ) : 
			base( convertibleType, converter )
		{}

		public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
		{
			// The match ignores case under the current culture. Non-string values become null via
			// the as cast and never match. For example, with NullString "NULL", the input "null"
			// yields null.
			if ( _nullString.Equals(value as string, StringComparison.CurrentCultureIgnoreCase) )
			{
				return null;
			}
			else
			{
				return base.ConvertFrom (context, culture, value);
			}	
		}

		
		public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
		{
			if ( value == null )
			{
				// A null value always becomes the marker string, whatever destinationType asks
				// for.
				return _nullString;
			}
			else
			{
				return base.ConvertTo (context, culture, value, destinationType);
			}	
		}

		public string NullString
		{
			get
			{
				return _nullString;
			}
			set
			{
				// Null is stored as the empty string so _nullString is never null, which the
				// Equals call in ConvertFrom relies on.
				_nullString = ( value == null ? string.Empty : value );
			}
		}
	}
}
