/*
 * Tests the shared TypeConverterRegistry singleton: SetUp fetches it and TearDown resets it, so
 * each test starts from the registry's default converters. The tests cover a repeated DateTime
 * registration, empty strings becoming null for int and DateTime, and culture-aware parsing of
 * doubles.
 */
using System.ComponentModel;
using System.Globalization;

using NUnit.Framework;

namespace LansaRio.Common.Util.Converter
{
	[TestFixture]
	public class TestCase_TypeConversionRegistry
	{
		TypeConverterRegistry _registry;

		[SetUp]
		public void SetUp()
		{
			_registry = TypeConverterRegistry.GetInstance();
		}
		[TearDown]
		public void TearDown()
		{
			_registry.Reset();
		}

		[Test, ExpectedException(typeof(System.ArgumentException))]
		public void TestRegisterOverPreRegisteredConverter()
		{
			// The test passes as soon as either registration throws ArgumentException; a DateTime
			// converter is already available by default, which the empty-string test relies on.
			_registry.RegisterConverter(new NullConverterAdapter(typeof(System.DateTime), new DateTimeConverter())
				);
			_registry.RegisterConverter(
				new NullConverterAdapter(typeof(System.DateTime), new DateTimeConverter())
				);
		}

		[Test]
		public void TestDefaultConverter()
		{
			// Passing a culture explicitly keeps the result from depending on the machine's
			// current culture.
			Assert.AreEqual(1.2, (double) _registry.GetConverter(typeof(double))
				.ConvertFromString(null, new CultureInfo("en-GB"), "1.2"),
				"Wrong default converter");
		}

		[Test]
		public void TestIntegerConverter_EmptyString()
		{
			TypeConverter converter = _registry.GetConverter(typeof(int));
			object value;
			value = converter.ConvertFromString("");
			Assert.IsNull(value, "Empty string should be converted to null");
		}

		[Test]
		public void TestDateConverter_EmptyString()
		{
			TypeConverter converter = _registry.GetConverter(typeof(System.DateTime));
			object value;
			value = converter.ConvertFromString("");
			Assert.IsNull(value, "Empty string should be converted to null");
		}

		[Test]
		public void TestDoubleConverter_GB()
		{
			EnhancedTypeConverter converter = _registry.GetConverter(typeof(double));
			double value;
			// en-GB uses a full stop as the decimal separator, so "1.23" gives 1.23.
			value = (double) converter.ConvertFromString(null, new CultureInfo("en-GB"), "1.23");
			Assert.AreEqual(1.23, value, "Wrong value");
		}
		[Test]
		public void TestDoubleConverter_France()
		{
			EnhancedTypeConverter converter = _registry.GetConverter(typeof(double));
			double value;
			// fr-FR uses a comma, so "1,23" also gives 1.23, showing the culture argument is
			// honoured.
			value = (double) converter.ConvertFromString(null, new CultureInfo("fr-FR"), "1,23");
			Assert.AreEqual(1.23, value, "Wrong value");
		}
	}
}
