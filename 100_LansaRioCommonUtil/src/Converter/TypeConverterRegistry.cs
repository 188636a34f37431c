namespace LansaRio.Common.Util.Converter {
  using System;
  using System.Collections;
  using System.ComponentModel;
  using LansaRio.Common.Util.Error;

  /// <summary>
  /// Acts as a repository for type converters.
  /// </summary>
  public class TypeConverterRegistry {

    /// <summary>
    /// Registers a <code>LinkedConverter</code>.
    /// </summary>
    /// <param name="converter">The converter to register</param>
    /// <exception cref="System.ArgumentException">
    /// Thrown if the a converter has already been registered for 
    /// <code>converter</code>'s data type.
    /// </exception>
    /// <exception cref="System.ArgumentNullException">
    /// Thrown is <code>converter</code> is null.
    /// </exception>
    public void RegisterConverter(LinkedConverter converter) {
      // Only one converter per exact type; a second registration throws instead of replacing the
      // first.
      ArgumentHelper.CheckNotNull("converter", converter);
      Type dataType = converter.ConvertibleType;

      if (_converters.Contains(dataType)) {
	throw new ArgumentException("Converter already registered "
							+ "for data type " + dataType.Name);
      }

      _converters.Add(dataType, converter);
    }

    /// <summary>
    /// Return a converter capable of converting any value for the specified data type to a string
    /// representation and back again.
    /// </summary>
    /// <param name="dataType">Data type to be converted.</param>
    /// <returns> converter capable of converting</returns>
    /// <exception cref="NotSupportedException">
    /// Thrown if no converter can be located for the data type.
    /// </exception>
    public EnhancedTypeConverter GetConverter(Type dataType) {
      ArgumentHelper.CheckNotNull("dataType", dataType);

      // The Hashtable indexer yields null for a missing key, which triggers the fallback to the
      // framework's TypeDescriptor converter, wrapped in NullConverterAdapter.
      LinkedConverter converter = (LinkedConverter) _converters[dataType];
      if (converter == null) {
	TypeConverter baseConverter = TypeDescriptor.GetConverter(dataType);
	if (baseConverter == null) {
	  throw new NotSupportedException(
	      "No converter available for data type '" + dataType.Name + "'");
	}
	return new NullConverterAdapter(dataType, baseConverter);
      }
      return converter;
    }

    /// <summary>
    /// Return the shared TypeConverterRegistry instance
    /// </summary>    
    /// <returns> The TypeConverterRegistry instance.</returns>
    public static TypeConverterRegistry GetInstance() {
      return s_instance;
    }

    /// <summary>
    /// Resets the registry of converters.
    /// </summary>
    public void Reset() {
      // Also removes the DateTime converter registered by the constructor; it is not
      // re-registered.
      _converters.Clear();
    }

    private TypeConverterRegistry() {
      RegisterConverter(TypeConverterFactory.CreateDateTimeConverter());
    }
            

    private readonly IDictionary _converters = new Hashtable();
    /// <summary>
    /// Built during type initialisation, so the DateTime converter is registered before any caller
    /// can reach GetInstance.
    /// </summary>
    private static readonly TypeConverterRegistry s_instance =
							new TypeConverterRegistry();
  }
}
