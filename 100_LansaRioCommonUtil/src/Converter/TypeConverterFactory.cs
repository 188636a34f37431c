using System;
using System.Collections;
using System.ComponentModel;

namespace LansaRio.Common.Util.Converter
{
	/// <summary>
	/// A factory for building type converters.  This is a facade over the various
	/// decorators available in this namespace, so as to make the process of 
	/// <code>dressing</code> converters easier.
	/// </summary>
	public class TypeConverterFactory
	{
		/// <summary>
		/// The private constructor means the factory is used only through its static methods.
		/// </summary>
		private TypeConverterFactory()
		{}

		/// <summary>
		/// The returned converter supports today's date shortcut.  It is also not
		/// picky about case/nulls.
		/// </summary>
		public static ShortcutTypeConverter CreateDateTimeConverter()
		{
			// The null adapter wraps the base converter and the shortcut layer goes outside it, so
			// shortcut text is checked before normal conversion.
			NullConverterAdapter baseConverter = 
				new NullConverterAdapter(typeof(DateTime), new DateTimeConverter());
			return new ShortcutTypeConverter(baseConverter, 
				new IShortcut[] { CurrentDateTimeShortcut.GetInstance() });
		}

		/// <summary>
		/// The returned converter supports today's date shortcut.  It is also not
		/// picky about case/nulls.
		/// </summary>
		public static ShortcutTypeConverter CreateDateConverter()
		{
			// This returns a shared instance, so every caller gets the same converter object.
			return DateConverter.GetInstance;
		}

		/// <summary>
		/// The returned converter maps from value to description as specified by the
		/// description argument.  Untranslatable labels will be passed along to the
		/// base converter, which is not picky about case or caught null values.
		/// </summary>
		public static EnhancedTypeConverter CreateValueListConverter(IDictionary valueList)
		{
			// The value list converter is wrapped in the null adapter so empty or null input is
			// handled before the list lookup.
			return new NullConverterAdapter(
				ValueListConverter.CreateConverter(valueList));
		}
	}
}
