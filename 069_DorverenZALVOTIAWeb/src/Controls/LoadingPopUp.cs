/*
 * Renders a progress dialog with no buttons, using the same themed frame as the other pop-ups. A
 * spinner image sits beside the message, and the closing row is shorter. The user cannot dismiss
 * it from inside, so it is shown and hidden through the open and close script that PopUpBase emits
 * for its ID.
 */
using System.Text;
using System.Web.UI;

namespace Dorveren.ZALVOTIA.Web.Controls {

	public class LoadingPopUp : PopUpBase {
		
		private string _title;
		private string _message;

		public string Title {
			get { return _title; }
			set { _title = value; }
		}

		public string Message {
			get { return _message; }
			set { _message = value; }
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
			// The spinner and the message share a nested two-cell table, so the text stays to the
			// right of the 16-pixel image in a 22-pixel cell.
			buffer.Append("<td id=\"ItemContent\">");
			buffer.Append("<table width=\"100%\" cellspacing=\"0\" cellpadding=\"0\">");
			buffer.Append("<tr>");
			buffer.Append("<td width=\"22\"><img src=\"Themes/Loading.gif\" width=\"16\" height=\"16\"></td>");
			buffer.Append("<td>" + _message + "</td>");
			buffer.Append("</tr>");
			buffer.Append("</table>");
			buffer.Append("</td>");
			buffer.Append("</tr>");
			buffer.Append("</table>");
			buffer.Append("</td>");
			buffer.Append("<td background=\"Themes/dialog_side_rt_ctr.png\" width=\"44\"></td>");
			buffer.Append("</tr>");
			buffer.Append("<tr>");
			// The bottom row uses its own corner and edge images at 34 pixels high, because there
			// is no button row to hold.
			buffer.Append("<td background=\"Themes/dialog_corner_lt2_btm.png\"></td>");
			buffer.Append("<td background=\"Themes/dialog_side_btm_ctr2.png\" height=\"34\"></td>");
			buffer.Append("<td background=\"Themes/dialog_corner_rt2_btm.png\"></td>");
			buffer.Append("</tr>");
			buffer.Append("</table>");
			printer.Write(buffer);
		}
	}
}
