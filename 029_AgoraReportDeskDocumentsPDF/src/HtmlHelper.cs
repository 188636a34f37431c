/*
 * Accumulates HTML text in one StringBuilder. Each call appends either a fixed tag or a tag built
 * from its arguments, and ToString returns everything appended since the helper was created or
 * last cleared. Nothing tracks open tags, so callers must pair start and end calls themselves.
 * Argument values are placed into attributes exactly as given.
 */
using System;
using System.Text;

namespace Agora.ReportDesk.Documents
{
	/// <summary>
	/// Builds an HTML page piece by piece for the document handlers' previews and portal views.
	/// It belongs with the shared Report Desk documents (024); the handlers that use it reference
	/// this assembly until it stands there.
	/// </summary>
	public class HtmlHelper
	{
		private StringBuilder _html = new StringBuilder();

		/// <summary>
		/// Setting Length to 0 empties the builder but keeps its allocated capacity for the next
		/// page.
		/// </summary>
		public void clear() { _html.Length = 0; }
		public void add(string html) { _html.Append(html); }
		public void addSpace() { _html.Append("&nbsp;"); }

		public void startPage() { _html.Append("<html>"); }
		public void endPage() { _html.Append("</html>"); }
		public void startHead() { _html.Append("<head>"); }
		public void endHead() { _html.Append("</head>"); }
		public void addMetaData(string attributes) { _html.Append("<meta " + attributes + ">"); }

		public void startBody(int leftMargin, int topMargin, int rightMargin, int bottomMargin)
		{
			// CSS margin shorthand runs top, right, bottom, left, so the arguments are reordered:
			// startBody(1, 2, 3, 4) gives margin:2px 3px 4px 1px.
			_html.Append("<body style=\"margin:" + topMargin + "px " + rightMargin + "px " + bottomMargin + "px " + leftMargin + "px\">");
		}
		public void endBody() { _html.Append("</body>"); }

		public void startTable(int border, int cellPadding, int cellSpacing, string width)
		{
			_html.Append("<table border=\"" + border + "\" cellpadding=\"" + cellPadding + "\" cellspacing=\"" + cellSpacing + "\" width=\"" + width + "\">");
		}
		public void startTable(int border, int cellPadding, int cellSpacing, string align, string valign)
		{
			_html.Append("<table border=\"" + border + "\" cellpadding=\"" + cellPadding + "\" cellspacing=\"" + cellSpacing + "\" align=\"" + align + "\" valign=\"" + valign + "\">");
		}
		public void endTable() { _html.Append("</table>"); }
		public void startTableRow() { _html.Append("<tr>"); }
		public void startTableRow(string height) { _html.Append("<tr height=\"" + height + "\">"); }
		public void endTableRow() { _html.Append("</tr>"); }
		public void startTableData() { _html.Append("<td>"); }
		public void startTableData(string align, string valign) { _html.Append("<td align=\"" + align + "\" valign=\"" + valign + "\">"); }
		/// <summary>
		/// When noWrap is true the bare nowrap attribute is added; width is always written, even
		/// when it is empty.
		/// </summary>
		public void startTableData(bool noWrap, string width) { _html.Append("<td" + (noWrap ? " nowrap" : "") + " width=\"" + width + "\">"); }
		public void endTableData() { _html.Append("</td>"); }

		public void startLink(string href, string target, string onClick)
		{
			// An empty target or onClick leaves that attribute out. Neither may be null, because
			// Length is read on both.
			_html.Append("<a href=\"" + href + "\"" + (target.Length > 0 ? " target=\"" + target + "\"" : "") + (onClick.Length > 0 ? " onclick=\"" + onClick + "\"" : "") + ">");
		}
		public void endLink() { _html.Append("</a>"); }
		public void addImage(string src, string width, string height, string alt)
		{
			_html.Append("<img src=\"" + src + "\" width=\"" + width + "\" height=\"" + height + "\" alt=\"" + alt + "\" border=\"0\">");
		}

		/// <summary>
		/// The builder is not cleared, so repeated calls return the same text, growing as more is
		/// appended.
		/// </summary>
		public override string ToString() { return _html.ToString(); }
	}
}
