/*
 * Checks format codes where a colour or other bracketed code comes before the real format, plus
 * date codes and text sections. Show formats one value with one code under the en-US culture set
 * before each test.
 */
using System;
using System.Globalization;
using System.Threading;
using NUnit.Framework;
using Agora.Common.ExcelNumberFormat;

namespace Agora.Common.ExcelNumberFormat.Tests
{
	// Edge cases of format codes: colour codes with dates, decimals, currency and fractions, dates and text sections.
	[TestFixture]
	public class FormatCodeEdgeCaseTests
	{
		[SetUp]
		public void SetUp()
		{
			Thread.CurrentThread.CurrentCulture = new CultureInfo("en-US");
		}

		private static string Show(string format, object value)
		{
			return new ExcelValueFormatter(format).ToValue(value, 0, null).Value;
		}

		[Test]
		public void AColourCodeDoesNotMakeANumberFormatADate()
		{
			// The d in Red must not count as a day code.
			Assert.IsFalse(ExcelFunctions.IsDateFormatted("[Red]0.00"));
		}

		[Test]
		public void DecimalPlacesChangeAfterTheThousandsComma()
		{
			Assert.AreEqual("#,##0.0", ExcelFunctions.IncreaseDecimalPlaces("#,##0"));
			Assert.AreEqual("#,##0.0", ExcelFunctions.DecreaseDecimalPlaces("#,##0.00"));
		}

		[Test]
		public void SafeFormatLeavesOutTheColourCode()
		{
			// Both the [Red] colour and the _) padding are removed.
			Assert.AreEqual("#,##0.00", ExcelValueFormatter.ToSafeFormat("[Red]#,##0.00_)"));
		}

		[Test]
		public void CurrencyAfterAColourGoesInFrontOfTheNumber()
		{
			// The bracketed currency code comes after the colour code, yet its symbol is placed in
			// front of the number.
			Assert.AreEqual("€5.50", Show("[Red][$€-407]#,##0.00", 5.5));
		}

		[Test]
		public void FractionAfterAColourIsSplitAtItsSlash()
		{
			// With ?/?, 2.25 shows as 2 and 1/4, and a fixed denominator of 4 shows 0.75 as 3/4.
			Assert.AreEqual("2 1/4", Show("[Blue]# ?/?", 2.25));
			Assert.AreEqual("3/4", Show("[Red]0/4", 0.75));
		}

		[Test]
		public void DatesShowMonthsHoursAndWeekdays()
		{
			DateTime afternoon = new DateTime(2024, 3, 15, 15, 42, 0);
			Assert.AreEqual("15/3/2024", Show("d/m/yyyy", afternoon));
			Assert.AreEqual("15:42", Show("h:mm", afternoon));
			// The quoted Week is printed as text, and dd is the day of the month, 11; h without
			// AM/PM shows 24-hour time, as in 15:42.
			Assert.AreEqual("Week 11", Show("\"Week\" dd", new DateTime(2024, 3, 11)));
			Assert.AreEqual("15/03/2024 Fri", Show("dd/mm/yyyy aaa", afternoon));
			// 2 days and 3 hours after the base date 1899-12-31.
			Assert.AreEqual("51:04", Show("[h]:mm", new DateTime(1900, 1, 2, 3, 4, 0)));
		}

		[Test]
		public void TextInATextSectionIsShownAsItIs()
		{
			// A text value goes to the @ section, and the _ and ? inside it stay as plain text.
			Assert.AreEqual("a_b?", Show("0;-0;0;@", "a_b?"));
		}
	}
}
