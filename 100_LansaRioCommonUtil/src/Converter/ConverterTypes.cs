using System;
using System.Collections;
using System.ComponentModel;
using System.Globalization;
using LansaRio.Common.Util.Error;

namespace LansaRio.Common.Util.Converter
{
	/// <summary>
	/// A type converter that knows the type it converts to and from strings.
	/// </summary>
	public class EnhancedTypeConverter : TypeConverter
	{
		private readonly Type _convertibleType;

		public EnhancedTypeConverter(Type convertibleType)
		{
			_convertibleType = convertibleType;
		}

		public Type ConvertibleType
		{
			get { return _convertibleType; }
		}
	}

	/// <summary>
	/// Hands each conversion on to another type converter; a failure to convert from a value is
	/// reported as a ConvertFromException.
	/// </summary>
	public class LinkedConverter : EnhancedTypeConverter
	{
		private readonly TypeConverter _converter;

		public LinkedConverter(EnhancedTypeConverter converter) : base(converter.ConvertibleType)
		{
			_converter = converter;
		}

		public LinkedConverter(Type convertibleType, TypeConverter converter) : base(convertibleType)
		{
			ArgumentHelper.CheckNotNull("converter", converter);
			_converter = converter;
		}

		public TypeConverter Converter
		{
			get { return _converter; }
		}

		public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
		{
			return _converter.CanConvertFrom(context, sourceType);
		}

		public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
		{
			return _converter.CanConvertTo(context, destinationType);
		}

		public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
		{
			try
			{
				return _converter.ConvertFrom(context, culture, value);
			}
			catch (ConvertFromException)
			{
				throw;
			}
			catch (Exception e)
			{
				throw new ConvertFromException(e, ConvertibleType, value == null ? null : value.GetType(), value);
			}
		}

		public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
		{
			return _converter.ConvertTo(context, culture, value, destinationType);
		}

		public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
		{
			return _converter.GetStandardValues(context);
		}

		public override bool GetStandardValuesExclusive(ITypeDescriptorContext context)
		{
			return _converter.GetStandardValuesExclusive(context);
		}

		public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
		{
			return _converter.GetStandardValuesSupported(context);
		}
	}

	/// <summary>
	/// A text that stands for a value, such as "+" for today.
	/// </summary>
	public interface IShortcut
	{
		bool IsShortcut(string text);
		object Evaluate(string text);
	}

	/// <summary>
	/// Converts from a string through the first shortcut that recognises it, else through the
	/// linked converter.
	/// </summary>
	public class ShortcutTypeConverter : LinkedConverter
	{
		private readonly ArrayList _shortcuts = new ArrayList();

		public ShortcutTypeConverter(EnhancedTypeConverter converter, IShortcut[] shortcuts) : base(converter)
		{
			ArgumentHelper.CheckNotNull("shortcuts", shortcuts);
			_shortcuts.AddRange(shortcuts);
		}

		public void AddShortcut(IShortcut shortcut)
		{
			ArgumentHelper.CheckNotNull("shortcut", shortcut);
			lock (_shortcuts.SyncRoot)
			{
				_shortcuts.Add(shortcut);
			}
		}

		public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
		{
			string text = value as string;
			if (text != null)
			{
				lock (_shortcuts.SyncRoot)
				{
					foreach (IShortcut shortcut in _shortcuts)
					{
						if (shortcut.IsShortcut(text))
						{
							return shortcut.Evaluate(text);
						}
					}
				}
			}
			return base.ConvertFrom(context, culture, value);
		}
	}

	/// <summary>
	/// The shared converter for dates: "+" is today, "" or null is null.
	/// </summary>
	public class DateConverter : ShortcutTypeConverter
	{
		private static readonly DateConverter s_instance = new DateConverter();

		private DateConverter()
			: base(new NullConverterAdapter(typeof(DateTime), new DateTimeConverter()),
			       new IShortcut[] { CurrentDateShortcut.GetInstance() })
		{
		}

		public static DateConverter GetInstance
		{
			get { return s_instance; }
		}
	}

	/// <summary>
	/// The values of a value list are not all of one type.
	/// </summary>
	public class MixedValueListException : SSException
	{
		internal const string __SSRES__USER = "The value list {0} mixes values of type '{1}' and '{2}'.";

		public MixedValueListException(IDictionary valueList, Type type, Type otherType)
			: base(new object[] { valueList, type, otherType })
		{}
	}
}
