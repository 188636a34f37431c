/*
 * Sets each page request's culture and UI culture. The source is the session's Culture value, else
 * the browser's first preferred language, else en-US. A neutral name such as fr becomes its
 * specific culture, fr-FR.
 */
using System.Globalization;
using System.Threading;
using System.Web.UI;

namespace Dorveren.ZALVOTIA.Web {

	public class PageBase : Page {

		private static readonly string DEFAULT_CULTURE = "en-US";

		protected override void InitializeCulture() {
			base.InitializeCulture();

			string culture = (string) Session["Culture"];
			if (string.IsNullOrEmpty(culture) && Request.UserLanguages != null && Request.UserLanguages.Length > 0) {
				culture = Request.UserLanguages[0];
			}

			if (string.IsNullOrEmpty(culture)) {
				culture = DEFAULT_CULTURE;
			}

			if (culture.Length < 3) {
				culture = CultureInfo.CreateSpecificCulture(culture).Name;
			}

			Thread.CurrentThread.CurrentCulture = CultureInfo.CreateSpecificCulture(culture);
			Thread.CurrentThread.CurrentUICulture = CultureInfo.CreateSpecificCulture(culture);
		}
	}
}
