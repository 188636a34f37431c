/*
 * Unit tests for the DateTime converter that TypeConverterFactory creates: a "+" shortcut that
 * should resolve to about the current time, an en-GB day-first date, and unparseable text that
 * must raise ConvertFromException. Each test builds its own converter, so the tests share no
 * state.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using NUnit.Framework;
using LansaRio.Common.Util.Converter;

namespace LansaRio.Common.Util.Converter
{
	/// <summary>
	/// Unit tests ensuring that dates are parsed in the correct way.
	/// </summary>
	[TestFixture]
	public class TestCase_TypeConverterFactory 
	{
		public TestCase_TypeConverterFactory()
		{
			// empty constructor
		}

		[Test]
		public void TestDateTimeConverter_Shortcut()
		{
			TypeConverter tc = TypeConverterFactory.CreateDateTimeConverter();
			// DateTime.Now is read after the conversion, so a correct result lies within the
			// 20-second window checked below.
			DateTime d = (DateTime) tc.ConvertFromString(
				null, new CultureInfo("en-GB"), "+");

			// Give 20 seconds tolerance
			DateTime expected = DateTime.Now;
			Assert.IsTrue(
				expected.Subtract(d).TotalSeconds < 20, 
				"Shortcut produced wrong datetime.  Expected something like " 
					+ expected + " but got " + d);
		}

		[Test]
		public void TestDateTimeConverter_Valid()
		{
			TypeConverter tc = TypeConverterFactory.CreateDateTimeConverter();
			// The en-GB culture reads "31/12/1999" as day 31, month 12.
			Assert.AreEqual(new DateTime(1999, 12, 31), tc.ConvertFromString(
				null, new CultureInfo("en-GB"), "31/12/1999"),
				"Wrong date");
		}

		[Test]
		[ExpectedException(typeof(ConvertFromException))]
		public void TestDateTimeConverter_Invalid()
		{
			TypeConverter tc = TypeConverterFactory.CreateDateTimeConverter();
			// Uses the overload without an explicit culture.
			tc.ConvertFromString("wibble");
		}
	}
}
