using System;
using System.Text;
using System.Globalization;
using LansaRio.Common.Util.Error;
using LansaRio.Common.Util.Logging;

namespace LansaRio.Common.Util.I18N
{
	/// <summary>
	/// Utiltity useful for handling <c>CultureInfo</c>.
	/// </summary>
	public class CultureUtil
	{
		private CultureUtil()
		{}
		
		/// <summary>
		/// Splits a <c>CultureInfo</c> object into language and country. For example, for culture zh-Hans-CN, it
		/// returns "zh" for language and "Hans-CN" for country.
		/// </summary>
		/// <param name="ci"> a <c>CultureInfo</c> object representing the specific culture.</param>
		/// <param name="language"> an output parameter which would be filled with language.</param>
		/// <param name="country"> an output parameter which would be filled with country.</param>
		public static void SplitCultureToLanguageCountry(CultureInfo ci, out string language, out string country)
		{
			// The language comes from the culture, while the country is whatever follows the first
			// '-' in the name. For example "zh-Hans-CN" gives "Hans-CN".
			string s = ci.Name.Replace('_', '-');
			language = ci.TwoLetterISOLanguageName;
			country = "";

			int iPos = s.IndexOf("-");

			// A neutral culture such as "en" has no '-', so the country stays empty.
			if (iPos > 0)
			{
				country = s.Substring(iPos+1);
			}
		}

		/// <summary>
		/// Retrieves the language code from a locale string, looks like "en", "en-GB" or "zh-Hans-CN".
		/// </summary>
		/// <param name="locale"> the locale string.</param>
		/// <returns> extracted language code.</returns>
		public static string GetLanguageCode(string locale)
		{
			// Split always returns at least one element, so this gives "" only for an empty
			// locale. A null locale throws.
			string[] arrLocale = locale.Split(new char[]{'-' , '_'});
			if (arrLocale.Length > 0)
			{
				return arrLocale[0];
			}
			else
			{
				return "";
			}
		}

		/// <summary>
		/// Retrieves the region(country) code from a locale string, looks like "en", "en-GB" or "zh-Hans-CN".
		/// </summary>
		/// <param name="locale"> the locale string.</param>
		/// <returns> extracted region(country) code.</returns>
		public static string GetRegionCode(string locale)
		{
			string[] arrLocale = locale.Split(new char[]{'-' , '_'});
			// The second segment may be a script rather than a region. For "zh-Hans-CN" this
			// returns "Hans".
			if (arrLocale.Length > 1)
			{
				return arrLocale[1];
			}
			else
			{
				return "";
			}
		}

		/// <summary>
		/// Retrieves the variant code from a locale string, looks like "en", "en-GB" or "zh-Hans-CN".
		/// </summary>
		/// <param name="locale"> the locale string.</param>
		/// <returns> extracted variant code.</returns>
		public static string GetVariantCode(string locale)
		{
			string[] arrLocale = locale.Split(new char[]{'-' , '_'});
			// A variant is returned only for exactly three parts. For "zh-Hans-CN" it is "CN", and
			// any longer code gives "".
			if (arrLocale.Length == 3)
			{
				return arrLocale[2];
			}
			else
			{
				return "";
			}
		}

		/// <summary>
		/// Returns true if the input string is a valid culture name(language name).
		/// </summary>
		public static bool IsValidCultureName(string name)
		{
			NullArgumentException.Check("name", name);

			bool valid = true;
			try
			{
				// CultureNotFoundException derives from ArgumentException, so unknown names are
				// reported as invalid instead of thrown.
				CultureInfo.CreateSpecificCulture(name);
			}
			catch (ArgumentException)
			{
				valid = false;
			}

			return valid;
		}

		/// <summary>
		/// Creates a <c>CultureInfo</c> object for specific language and country.
		/// </summary>
		/// <param name="language"> language.</param>
		/// <param name="country"> country.</param>
		public static CultureInfo GetCultureInfo(object language, object country)
		{
			NullArgumentException.Check("language", language);

			string strLanguageAndCountry = language.ToString();

			// A country that is null or only whitespace is left out, so just the language is used.
			if(country != null && country.ToString().Trim().Length > 0)
			{
				strLanguageAndCountry = strLanguageAndCountry + "-" + country;
			}           

			// The combined name has to be one the framework knows, or the constructor throws.
			return new CultureInfo(strLanguageAndCountry);
		}
		
		/// <summary>
		/// Gets <c>CultureInfo</c> from specific language, country and variant(such as different writing
		/// format for some culture, i.e. SimpleChinese and TraditionalChinese) strings.
		/// </summary>
		/// <param name="language"> language string</param>
		/// <param name="country"> country string</param>
		/// <param name="variant"> variant string</param>
		/// <returns> a <c>CultureInfo</c> object.</returns>
		public static CultureInfo GetCultureInfo(string language, string country, string variant)
		{
			NullArgumentException.Check("language", language);

			StringBuilder localeString = new StringBuilder(language.ToString());

			if(country != null && country.ToString().Trim().Length > 0)
			{
				localeString.Append("-").Append(country);
			}
			
			if(variant != null && variant.Trim().Length > 0)
			{
				localeString.Append("-").Append(variant);
			}
			
			// The parts are joined as language-country-variant. For example "zh", "CN", "Hans"
			// gives "zh-CN-Hans".
			return new CultureInfo(localeString.ToString());
		}
		
		/// <summary>
		/// Windows identifier of the user's default locale.
		/// </summary>
		public static readonly int LOCALE_USER_DEFAULT = 1024;
		
		/// <summary>
		/// Windows locale information type for the measurement system.
		/// </summary>
		public static readonly int LOCALE_IMEASURE = 13;
	}
}
