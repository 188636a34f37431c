/*
 * Fills the error page's browser title, panel heading and close-button caption with localised text
 * looked up by key for this page type, after PageBase has set the request culture.
 */
using System;
using Dorveren.ZALVOTIA.Web.Utils;
using System.Web.UI.WebControls;

namespace Dorveren.ZALVOTIA.Web {
	public class ErrorMessage : PageBase {

		protected System.Web.UI.WebControls.Label iTitlePanel;
		protected System.Web.UI.WebControls.Button iCloseButton;

		protected void Page_Load(object sender, EventArgs e) {
			Page.Title = WebUtils.GetLocalisedValue(typeof(ErrorMessage), "Title.Bowser");
			iTitlePanel.Text = WebUtils.GetLocalisedValue(typeof(ErrorMessage), "Title.Panel");
			iCloseButton.Text = WebUtils.GetLocalisedValue(typeof(ErrorMessage), "Label.CloseButton");
		}
	}
}
