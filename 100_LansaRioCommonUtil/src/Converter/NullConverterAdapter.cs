using System;
using System.ComponentModel;
using System.Globalization;

namespace LansaRio.Common.Util.Converter
{
	/// <summary>
	/// Used to wrap any type converter and allow it to return any value
	/// as a null.
	/// </summary>
	/// <remarks>
	/// This class is similar to NullableConverter but NullableConverter
	/// cannot be subclassed and provides little configurability.
	/// </remarks>
	/// <example>
	/// TypeConverter timeConverter = new TimeConverter( "dd/MM/yyyy" );
	/// EnhancedTypeConverter converters = new EnhancedTypeConverter( timeConverter );
	/// NullConverterAdapter nullTimeConverter = new NullConverterAdapter( converters );
	/// </example>
	public class NullConverterAdapter : LinkedConverter
	{
		/// <summary>
		/// Wraps the passed EnhancedTypeConverter, reusing its configuration
		/// for conversion of non-null values.
		/// </summary>
		public NullConverterAdapter(EnhancedTypeConverter converter) : base(converter) {}

		/// <summary>
		/// Wraps the passed EnhancedTypeConverter, reusing its configuration
		/// for conversion of non-null values.
		/// </summary>
		public NullConverterAdapter(Type convertibleType, TypeConverter converter) : base(convertibleType, converter) {}

		/// <summary>
		/// Converts the value to the destination type.
		/// No conversion from string is possible since the string will
		/// always be translated as a null.
		/// </summary>
		/// <param name="value">The value to convert</param>
		/// <returns>The converted value or null if value == null or value == ""</returns>
		public override object ConvertFrom( ITypeDescriptorContext context, CultureInfo culture, object value )
		{
			// A string converter keeps "" as an empty string instead of turning it into null.
			if ( Converter is StringConverter && "".Equals(value) )
			{
				return "";
			}
			else if ( value == null || "".Equals(value) )
			{
				return null;
			}
			else
			{
				return base.ConvertFrom( context, culture, value );
			}
		}
	}
}
