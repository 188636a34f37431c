/*
 * Checks a NullStringConverter that wraps the registry's int converter and uses "Empty" as its
 * null marker. When reading, the empty string, the marker and the marker in upper case must all
 * give null. When writing, null must give the marker and 11 must give "11".
 */
using System;
using NUnit.Framework;

namespace LansaRio.Common.Util.Converter
{
	/// <summary>
	/// Test for <c>NullStringConverter</c>
	/// </summary>
	[TestFixture]
	public class NullStringConverter_Test
	{
		private const String NULL_STRING = "Empty";
		private NullStringConverter _converter;

		[SetUp]
		public void SetUp()
		{
			// SetUp builds a fresh converter for every test, so each test starts with the same
			// marker. The wrapped int converter handles the non-null values.
			EnhancedTypeConverter subConverter = TypeConverterRegistry.GetInstance().GetConverter(typeof(int));
			_converter = new NullStringConverter(subConverter);
			_converter.NullString = NULL_STRING;
		}

		[TearDown]
		public void TearDown()
		{
			_converter = null;
		}

		/// <summary>
		/// Test conversion to object
		/// </summary>
		[Test]
		public void ConvertEmptyString()
		{
			Object value = _converter.ConvertFromString("");

			Assert.IsNull(value,"Empty string should represent null");
		}

		/// <summary>
		/// Test conversion to object
		/// </summary>
		[Test]
		public void ConvertNullString()
		{
			Object value = _converter.ConvertFromString(NULL_STRING);

			Assert.IsNull(value,"Null string should represent null");
		}

		/// <summary>
		/// Test conversion to object
		/// </summary>
		[Test]
		public void ConvertNullString_CaseInsensitive()
		{
			// ToUpper turns "Empty" into "EMPTY", so this test passes only if the marker match
			// ignores case.
			Object value = _converter.ConvertFromString(NULL_STRING.ToUpper());

			Assert.IsNull(value,"Null string should represent null");
		}

		[Test]
		public void ConvertNull()
		{
			String result = _converter.ConvertToString(null);

			Assert.AreEqual(NULL_STRING, result, "Wrong string");
		}

		[Test]
		public void ConvertNonNull()
		{
			String result = _converter.ConvertToString(11);

			Assert.AreEqual("11", result, "Wrong string");
		}
	}
}
