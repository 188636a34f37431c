/*
 * Renders a confirmation dialog inside the overlay that PopUpBase shows and hides. The dialog is a
 * three-by-three table of themed frame images around a title, a message, an OK button and an
 * optional Cancel button. Title, message, labels and handlers are written into the HTML exactly as
 * given, with no encoding, so they may carry markup.
 */
using System.Text;
using System.Web.UI;

namespace Dorveren.ZALVOTIA.Web.Controls {

	public class ConfirmPopUp : PopUpBase {
		
		private string _title;
		private string _message;
		private string _confirmLabel = "OK";
		private string _cancelLabel = "Cancel";
		/// <summary>
		/// OnConfirm and OnCancel become the buttons' onClick script, so the default "#" makes a
		/// click do nothing. Set them to script such as "confirm.close()", using the functions
		/// PopUpBase defines for the control ID.
		/// </summary>
		private string _onConfirm = "#";
		private string _onCancel = "#";
		private bool _showCancelButton = true;

		public string Title {
			get { return _title; }
			set { _title = value; }
		}

		public string Message {
			get { return _message; }
			set { _message = value; }
		}

		public string ConfirmLabel {
			get { return _confirmLabel; }
			set { _confirmLabel = value; }
		}

		public string CancelLabel {
			get { return _cancelLabel; }
			set { _cancelLabel = value; }
		}
		public string OnConfirm {
			get { return _onConfirm; }
			set { _onConfirm = value; }
		}

		public string OnCancel {
			get { return _onCancel; }
			set { _onCancel = value; }
		}

		public bool ShowCancelButton {
			get { return _showCancelButton; }
			set { _showCancelButton = value; }
		}

		/// <summary>
		/// WebControl.Render calls this between RenderBeginTag and RenderEndTag, so the table lands
		/// inside PopUpBase's centred overlay cell.
		/// </summary>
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
			buffer.Append("<td id=\"ItemContent\">" + _message + "</td>");
			buffer.Append("</tr>");
			buffer.Append("</table>");
			buffer.Append("</td>");
			buffer.Append("<td background=\"Themes/dialog_side_rt_ctr.png\" width=\"44\"></td>");
			buffer.Append("</tr>");
			buffer.Append("<tr>");
			buffer.Append("<td background=\"Themes/dialog_corner_lt_btm.png\"></td>");
			buffer.Append("<td background=\"Themes/dialog_side_btm_ctr.png\" valign=\"top\" height=\"64\" style=\"padding-top: 10px; text-align: center;\">");
			buffer.Append("<input type=\"button\" style=\"width: 70px;\" value=\"" + _confirmLabel + "\" onClick=\"" + _onConfirm + "\">");
			// When ShowCancelButton is false only the confirm button appears. A null label or
			// handler renders as an empty attribute value.
			if (_showCancelButton) {
				buffer.Append("&nbsp;<input type=\"button\" style=\"width: 70px;\" value=\"" + _cancelLabel + "\" onClick=\"" + _onCancel + "\">");
			}
			buffer.Append("</td>");
			buffer.Append("<td background=\"Themes/dialog_corner_rt_btm.png\"></td>");
			buffer.Append("</tr>");
			buffer.Append("</table>");
			printer.Write(buffer);
		}
	}
}
