/*
 * Wraps a derived control's contents in a modal overlay. RenderBeginTag writes a script object
 * named after the ID, with open and close functions, and opens a full-page content div.
 * RenderEndTag closes that div and adds a darkened background div. Both divs start hidden. For ID
 * "confirm", confirm.open() makes _confirmContent and _confirmBackground visible and
 * confirm.close() hides them.
 */
using System.Text;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Dorveren.ZALVOTIA.Web.Controls {

	public class PopUpBase : WebControl {

		private string _id;

		/// <summary>
		/// ID is kept in a plain field and used as a script variable name and in element ids, so it
		/// must be a valid JavaScript identifier and unique on the page.
		/// </summary>
		public override string ID {
			get { return _id; }
			set { _id = value; }
		}

		public override void RenderBeginTag(HtmlTextWriter printer) {
			StringBuilder buffer = new StringBuilder();
			buffer.Append("<script language=\"javascript\" type=\"text/javascript\">");
			buffer.Append("var " + _id + " = new Object();");
			buffer.Append(_id + ".open = function () {");
			buffer.Append(_id + "._operate(\"visible\");");
			buffer.Append("};");
			buffer.Append(_id + ".close = function () {");
			buffer.Append(" " + _id + "._operate(\"hidden\");");
			buffer.Append("};");
			buffer.Append(_id + "._operate = function (value) {");
			buffer.Append("document.getElementById(\"_" + _id + "Content\").style.visibility = value;");
			buffer.Append("document.getElementById(\"_" + _id + "Background\").style.visibility = value;");
			buffer.Append("};");
			buffer.Append("</script>");
			buffer.Append("<div id=\"_" + _id + "Content\" style=\"visibility: hidden; top: 0px; left: 0px; position: absolute; width: 100%; height: 100%; z-index: 2002; _top: expression(eval(document.compatMode && document.compatMode == 'CSS1Compat') ?  documentElement.scrollTop + (document.documentElement.clientHeight - this.offsetHeight) / 2 : document.body.scrollTop + (document.body.clientHeight - this.clientHeight) / 2);\">");
			buffer.Append("<table width=\"100%\" height=\"100%\" cellspacing=\"0\" cellpadding=\"0\">");
			buffer.Append("<tr>");
			buffer.Append("<td align=\"center\">");
			printer.Write(buffer);
		}

		/// <summary>
		/// Must stay paired with RenderBeginTag, because it closes the cell, table and div opened
		/// there. The background sits at z-index 2001, just below the content's 2002.
		/// </summary>
		public override void RenderEndTag(HtmlTextWriter printer) {
			StringBuilder buffer = new StringBuilder();
			buffer.Append("</td>");
			buffer.Append("</tr>");
			buffer.Append("</table>");
			buffer.Append("</div>");
			buffer.Append("<div id=\"_" + _id + "Background\" style=\"visibility: hidden; top: 0px; left: 0px; position: absolute; width: 100%; height: 100%; background-color: #000000; filter: alpha(opacity=75); opacity: 0.75; z-index: 2001; _top: expression(eval(document.compatMode && document.compatMode == 'CSS1Compat') ?  documentElement.scrollTop + (document.documentElement.clientHeight - this.offsetHeight) / 2 : document.body.scrollTop + (document.body.clientHeight - this.clientHeight) / 2);\"></div>");
			printer.Write(buffer);
		}
	}
}
