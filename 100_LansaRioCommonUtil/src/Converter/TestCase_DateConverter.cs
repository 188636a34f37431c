/*
 * Tests the date TypeConverter made by TypeConverterFactory: null formats to an empty string, text
 * is parsed and dates are formatted by the culture passed in, and shortcut text is turned into
 * dates. One test registers MockDateShortcut on DateConverter.GetInstance and then expects a
 * converter newly made by the factory to resolve "skw" with that shortcut.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using NUnit.Framework;

namespace LansaRio.Common.Util.Converter
{
    [TestFixture]
    public class TestCase_DateConverter
    {
        [Test]
        public void ConvertNullDate()
        {
            TypeConverter converter = TypeConverterFactory.CreateDateConverter();
            string result = converter.ConvertToString(null);
            Assert.AreEqual("", result);
        }

        [Test]
        public void TestDateConverter_CustomShortcut()
        {
            DateConverter.GetInstance.AddShortcut(new MockDateShortcut());

            TypeConverter converter = TypeConverterFactory.CreateDateConverter();
            DateTime result = (DateTime)converter.ConvertFromString("skw");

            Assert.AreEqual(MockDateShortcut.MOCK_DATE, result,
                            "Shortcut produced wrong date.");
        }

        [Test]
        public void TestDateConverter_Shortcut()
        {
            TypeConverter converter = TypeConverterFactory.CreateDateConverter();
            // "+" is a built-in shortcut expected to give today; the check accepts a result up to
            // 20 seconds before midnight today and also any later one, because a later result
            // makes the difference negative.
            DateTime result = (DateTime)converter.ConvertFromString(null, new CultureInfo("en-GB"), "+");
            DateTime today  = DateTime.Today;
            Assert.IsTrue(today.Subtract(result).TotalSeconds < 20,
                          "Shortcut produced wrong date.  Expected something like " + today + " but got " + result);
        }

        [Test]
        public void TestDateConverter_FromString()
        {
            TypeConverter converter = TypeConverterFactory.CreateDateConverter();

            // en-GB reads the day first, so 11 is the day and 9 the month, and the one-digit year
            // 1 is expected to become 2001.
            object result = converter.ConvertFromString(null, new CultureInfo("en-GB"), "11/9/1");
            Assert.AreEqual(new DateTime(2001, 9, 11), result, "Wrong date");
        }

        [Test]
        public void TestDateConverter_ToString()
        {
            TypeConverter converter = TypeConverterFactory.CreateDateConverter();

            // en-GB short dates pad day and month to two digits, giving 11/09/2001 rather than
            // 11/9/2001.
            Assert.AreEqual("11/09/2001",
                            converter.ConvertToString(null, new CultureInfo("en-GB"), new DateTime(2001, 9, 11)),
                            "Wrong date");
        }

        [Test]
        public void TestDateConverter_CanConvert()
        {
            TypeConverter converter = TypeConverterFactory.CreateDateConverter();

            Assert.IsTrue(converter.CanConvertFrom(typeof (String)), "Should be able to convert string");
        }

        [Test]
        public void TestDateConverter_FromString_US()
        {
            TypeConverter converter = TypeConverterFactory.CreateDateConverter();

            // en-US reads the month first, so "9/11/1" names the same 11 September 2001 as the
            // en-GB test.
            Assert.AreEqual(new DateTime(2001, 9, 11),
                            converter.ConvertFromString(null, new CultureInfo("en-US"), "9/11/1"),
                            "Wrong date");
        }

        [Test]
        public void TestDateConverter_ToString_US()
        {
            TypeConverter converter = TypeConverterFactory.CreateDateConverter();

            // en-US formatting leaves the month unpadded, giving 9/11/2001.
            Assert.AreEqual("9/11/2001",
                            converter.ConvertToString(null, new CultureInfo("en-US"), new DateTime(2001, 9, 11)),
                            "Wrong date");
        }
    }

    #region MockDateShortcut

    /// <summary>
    /// Accepts only the exact, case-sensitive text "skw" and turns it into MOCK_DATE, a date a test
    /// can tell apart from the built-in shortcuts' results.
    /// </summary>
    internal class MockDateShortcut : IShortcut
    {
        public static readonly DateTime MOCK_DATE = new DateTime(1973, 04, 11);

        #region IShortcut Members

        public bool IsShortcut(string text)
        {
            return (text == "skw");
        }

        public object Evaluate(string text)
        {
            if (IsShortcut(text))
            {
                return MOCK_DATE;
            }
            else
            {
                // Evaluate throws rather than returning null for any text that IsShortcut rejects.
                throw new ArgumentException("Unrecognised shortcut '" + text + "'");
            }
        }

        #endregion
    }

    #endregion
}
