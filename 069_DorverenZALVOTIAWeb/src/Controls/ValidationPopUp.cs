/*
 * Renders a sign-in dialog inside the PopUpBase overlay. It holds a title, an empty error
 * container, username and password fields, a submit button and a reset button. Field labels are
 * looked up by key through WebUtils.GetLocalisedValue with this type. The submit button runs the
 * OnSubmit script; the reset button clears both fields.
 */
using System.Text;
using System.Web.UI;
using Dorveren.ZALVOTIA.Web.Utils;

namespace Dorveren.ZALVOTIA.Web.Controls {

	public class ValidationPopUp : PopUpBase {
		
		private string _title;
		/// <summary>
		/// None of the label or handler fields has a default. A null one renders as an empty button
		/// caption or an empty onClick.
		/// </summary>
		private string _submitLabel;
		private string _resetLabel;
		private string _onSubmit;

		public string Title {
			get { return _title; }
			set { _title = value; }
		}

		public string SubmitLabel {
			get { return _submitLabel; }
			set { _submitLabel = value; }
		}

		public string ResetLabel {
			get { return _resetLabel; }
			set { _resetLabel = value; }
		}

		public string OnSubmit {
			get { return _onSubmit; }
			set { _onSubmit = value; }
		}

		protected override void RenderContents(HtmlTextWriter printer) {
			StringBuilder buffer = new StringBuilder();
			buffer.Append("<table cellspacing=\"0\" cellpadding=\"0\">");
			buffer.Append("<tr>");
			buffer.Append("<td background=\"Themes/dialog_corner_lt_top.png\"></td>");
			buffer.Append("<td background=\"Themes/dialog_side_top_ctr.png\" height=\"54\" style=\"font-size: 12px; font-weight: 600; padding-top: 24px; color: #FFFFFF;\">" + _title + "</td>");
			buffer.Append("<td background=\"Themes/dialog_corner_rt_top.png\"></td>");
			buffer.Append("</tr>");
			buffer.Append("<tr>");
			buffer.Append("<td background=\"Themes/dialog_side_lt_ctr.png\" width=\"44\"></td>");
			buffer.Append("<td bgcolor=\"#FFFFFF\" style=\"padding-top: 15px; padding-bottom: 15px; padding-left: 5px; padding-right: 5px;\">");
			buffer.Append("<table width=\"100%\" cellspacing=\"0\" cellpadding=\"0\">");
			buffer.Append("<tr>");
			// The div starts empty. Its id is the control ID followed by ErrorMessageContainer, so
			// ID "login" gives loginErrorMessageContainer.
			buffer.Append("<td><div id=\"" + ID + "ErrorMessageContainer\"></div></td>");
			buffer.Append("</tr>");
			buffer.Append("<tr>");
			buffer.Append("<td id=\"ItemContent\">");
			buffer.Append("<table width=\"100%\" cellspacing=\"0\" cellpadding=\"0\">");
			buffer.Append("<tr>");
			buffer.Append("<td id=\"ItemLabel\">" + WebUtils.GetLocalisedValue(typeof(ValidationPopUp), "Label.Username") + "</td>");
			buffer.Append("<td id=\"Required\">*</td>");
			// The inputs have the fixed ids iUsername and iPassword, which the reset button finds
			// by getElementById. With two of these dialogs on a page, getElementById returns only
			// the first match.
			buffer.Append("<td><input type=\"text\" id=\"iUsername\" style=\"width: 200px;\"></td>");
			buffer.Append("</tr>");
			buffer.Append("</table>");
			buffer.Append("</td>");
			buffer.Append("</tr>");
			buffer.Append("<tr>");
			buffer.Append("<td id=\"ItemContent\">");
			buffer.Append("<table width=\"100%\" cellspacing=\"0\" cellpadding=\"0\">");
			buffer.Append("<tr>");
			buffer.Append("<td id=\"ItemLabel\">" + WebUtils.GetLocalisedValue(typeof(ValidationPopUp), "Label.Password") + "</td>");
			buffer.Append("<td id=\"Required\">*</td>");
			buffer.Append("<td><input type=\"password\" id=\"iPassword\" style=\"width: 200px;\"></td>");
			buffer.Append("</tr>");
			buffer.Append("</table>");
			buffer.Append("</td>");
			buffer.Append("</tr>");
			buffer.Append("</table>");
			buffer.Append("</td>");
			buffer.Append("<td background=\"Themes/dialog_side_rt_ctr.png\" width=\"44\"></td>");
			buffer.Append("</tr>");
			buffer.Append("<tr>");
			buffer.Append("<td background=\"Themes/dialog_corner_lt_btm.png\"></td>");
			buffer.Append("<td background=\"Themes/dialog_side_btm_ctr.png\" valign=\"top\" height=\"64\" style=\"padding-top: 10px; padding-left: 98px;\">");
			// The reset button's script is fixed here. It blanks both inputs and leaves the error
			// container unchanged.
			buffer.Append("<input type=\"button\" style=\"width: 70px;\" value=\"" + _submitLabel + "\" onClick=\"" + _onSubmit + "\">&nbsp;<input type=\"button\" style=\"width: 70px;\" value=\"" + _resetLabel + "\" onClick=\"document.getElementById('iUsername').value = ''; document.getElementById('iPassword').value = ''\">");
			buffer.Append("</td>");
			buffer.Append("<td background=\"Themes/dialog_corner_rt_btm.png\"></td>");
			buffer.Append("</tr>");
			buffer.Append("</table>");
			printer.Write(buffer);
		}
	}
}
