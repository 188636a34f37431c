/*
 * Round-trips values through ExcelValueFormatter and ExcelValueDeformatter, and checks
 * ExcelFunctions' date serials and A1-style references. SetUp fixes the thread culture to en-US
 * before each test, so the separators, the $ symbol and the month names in the expectations do not
 * depend on the machine.
 */
using System;
using System.Drawing;
using System.Globalization;
using System.Threading;
using NUnit.Framework;
using Agora.Common.ExcelNumberFormat;

namespace Agora.Common.ExcelNumberFormat.Tests
{
	[TestFixture]
	public class ExcelNumberFormatTests
	{
		[SetUp]
		public void SetUp()
		{
			Thread.CurrentThread.CurrentCulture = new CultureInfo("en-US");
		}

		[Test]
		public void FormatsValueAndReadsItBack()
		{
			ExcelValueFormatter formatter = new ExcelValueFormatter("#,##0.00;[Red]-#,##0.00");
			// Positive values use the first section and keep their own colour. Negatives use the
			// second section, whose literal minus and [Red] override the colour.
			ExcelValue positive = formatter.ToValue(1234.5, 0, null);
			ExcelValue negative = formatter.ToValue(-1234.5, 0, null);

			Assert.AreEqual("1,234.50", positive.Value);
			Assert.IsFalse(positive.OverriddenColor);
			Assert.AreEqual("-1,234.50", negative.Value);
			Assert.IsTrue(negative.OverriddenColor);
			Assert.AreEqual(Color.Red.ToArgb(), negative.Color.ToArgb());

			ExcelDeformattedFormats format;
			// -1,234.50 fails the plain parse because of the comma and has no currency symbol, so
			// the thousands-separator parse reads it as Number.
			Assert.AreEqual(-1234.5, ExcelValueDeformatter.ToValue(negative.Value, out format));
			Assert.AreEqual(ExcelDeformattedFormats.Number, format);

			string money = new ExcelValueFormatter("$#,##0.00").ToValue(1234.5, 0, null).Value;
			Assert.AreEqual("$1,234.50", money);
			// The $ sends the text to the currency branch, which strips the symbol and parses
			// 1,234.50.
			Assert.AreEqual(1234.5, ExcelValueDeformatter.ToValue(money, out format));
			Assert.AreEqual(ExcelDeformattedFormats.Currency, format);

			string percent = new ExcelValueFormatter("0.0%").ToValue(0.125, 0, null).Value;
			Assert.AreEqual("12.5%", percent);
			Assert.AreEqual(0.125, (double)ExcelValueDeformatter.ToValue(percent, out format), 1e-12);
			Assert.AreEqual(ExcelDeformattedFormats.Percentage, format);
		}

		[Test]
		public void ReadsBackDatesFractionsAndText()
		{
			ExcelDeformattedFormats format;
			// Brackets around a currency amount make it negative and give Currency2.
			Assert.AreEqual(-12.0, ExcelValueDeformatter.ToValue("($12.00)", out format));
			Assert.AreEqual(ExcelDeformattedFormats.Currency2, format);
			// The text splits at its space into the whole part 1 and the fraction 1/2, giving 1 +
			// 0.5 = 1.5.
			Assert.AreEqual(1.5, ExcelValueDeformatter.ToValue("1 1/2", out format));
			Assert.AreEqual(ExcelDeformattedFormats.Fraction, format);
			Assert.AreEqual(new DateTime(2024, 3, 15), ExcelValueDeformatter.ToValue("15-Mar-2024", out format));
			Assert.AreEqual(ExcelDeformattedFormats.Date, format);
			// 10:30 PM matches the h:mm tt time pattern, so only the time of day is checked.
			Assert.AreEqual(new TimeSpan(22, 30, 0), ((DateTime)ExcelValueDeformatter.ToValue("10:30 PM", out format)).TimeOfDay);
			Assert.AreEqual(ExcelDeformattedFormats.Time, format);
			Assert.AreEqual("north", ExcelValueDeformatter.ToValue("north", out format));
			Assert.AreEqual(ExcelDeformattedFormats.String, format);
		}

		[Test]
		public void DateFormatSetsTypeAndSerialRoundTrips()
		{
			ExcelValueFormatter formatter = new ExcelValueFormatter("yyyy-mm-dd");
			Assert.AreEqual(ExcelFormatType.Date, formatter.Type);
			Assert.AreEqual(ExcelFormatType.Number, new ExcelValueFormatter("#,##0.0").Type);

			DateTime day = new DateTime(2024, 3, 15);
			double serial = ExcelFunctions.GetDateAsDouble(day, false);
			// The serial must convert back to the same day for either value of the flag.
			Assert.AreEqual(45366d, serial);
			Assert.AreEqual(day, ExcelFunctions.GetDoubleAsDate(serial, false));
			Assert.AreEqual(day, ExcelFunctions.GetDoubleAsDate(ExcelFunctions.GetDateAsDouble(day, true), true));
		}

		[Test]
		public void CellReferencesRoundTrip()
		{
			// Column 28 is AB, since A to Z cover 1 to 26 and AA is 27; the row number is written
			// as it is.
			Assert.AreEqual("AB12", ExcelFunctions.ToCellReference(12, 28));
			int r1, c1, r2, c2;
			Assert.IsTrue(ExcelFunctions.TryResolveCellReference("B2:$AB$12", out r1, out c1, out r2, out c2));
			// The resolved indexes are zero-based and the $ anchors are ignored: B2 gives row 1,
			// column 1, and $AB$12 gives 11, 27.
			Assert.AreEqual(new[] { 1, 1, 11, 27 }, new[] { r1, c1, r2, c2 });
			// The row number must follow the column letters.
			Assert.IsFalse(ExcelFunctions.TryResolveCellReference("12B", out r1, out c1, out r2, out c2));
		}
	}
}
