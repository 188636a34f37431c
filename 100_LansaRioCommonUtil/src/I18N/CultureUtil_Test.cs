/*
 * Checks the static CultureUtil helpers: validating culture names, splitting a CultureInfo into
 * language and country parts, and pulling language, region and variant codes out of names. Each
 * test calls one helper directly and asserts on its result.
 */
using System;
using NUnit.Framework;
using System.Globalization;

namespace LansaRio.Common.Util.I18N
{
	/// <summary>
	/// Test fixture for CultureUtil
	/// </summary>
	[TestFixture]
	public class CultureUtil_Test
	{
		[Test]
		public void IsValidCultureName()
		{
			Assert.IsFalse( CultureUtil.IsValidCultureName("not-Valid") );
			// An empty name is expected to count as valid, unlike a malformed one such as
			// "not-Valid".
			Assert.IsTrue( CultureUtil.IsValidCultureName(String.Empty) );
			Assert.IsTrue( CultureUtil.IsValidCultureName("en-GB") );
		}

		[Test]
		public void SplitCultureToLanguageCountry()
		{
			string language;
			string country;

			CultureInfo cultureInfo = new CultureInfo("en-GB");
			CultureUtil.SplitCultureToLanguageCountry(cultureInfo, out language, out country);
			Assert.AreEqual("en", language, "language should be en");
			Assert.AreEqual("GB", country, "country should be GB");

			// this one has both a Language and a Country
			cultureInfo = new CultureInfo("zh-CHS");
			// "zh-CHS" is expected to split at the hyphen, giving "zh" and the three-letter "CHS"
			// as the country part.
			CultureUtil.SplitCultureToLanguageCountry(cultureInfo, out language, out country);
			Assert.AreEqual("zh", language, "language should be en");
			Assert.AreEqual("CHS", country, "country should be GB");
		}

		[Test]
		public void GetLanguageCode()
		{
			Assert.AreEqual("en", CultureUtil.GetLanguageCode("en-GB"));
			// The code getters should accept an underscore separator as well as a hyphen.
			Assert.AreEqual("en", CultureUtil.GetLanguageCode("en_GB"));
		}

		[Test]
		public void GetRegionCode()
		{
			Assert.AreEqual("GB", CultureUtil.GetRegionCode("en-GB"));
			Assert.AreEqual("GB", CultureUtil.GetRegionCode("en_GB"));
		}

		[Test]
		public void GetVariantCode()
		{
            // The variant is the third segment, after language and region.
            Assert.AreEqual("SCO", CultureUtil.GetVariantCode("en-GB-SCO"));
			Assert.AreEqual("SCO", CultureUtil.GetVariantCode("en_GB_SCO"));
		}

	}
}
