// Missing from the tree: the HTML overview control that frmListing hosts. It writes the listing of a
// repository item (its name, type and, where given, the authorization object or the selected object IDs)
// as an HTML page into a temporary file and shows that page's text.
using System;
using System.Collections;
using System.IO;
using System.Net;
using System.Text;
using System.Windows.Forms;

namespace AlnoLix.Controls
{
	public class ctlOverviewHTML : UserControl
	{
		private readonly TextBox m_View = new TextBox();
		private string m_TempFile;

		public ctlOverviewHTML()
		{
			m_View.Multiline = true;
			m_View.ReadOnly = true;
			m_View.ScrollBars = ScrollBars.Both;
			m_View.Dock = DockStyle.Fill;
			this.Controls.Add(m_View);
		}

		/// <summary>IDs of the authorization objects the listing is limited to; null lists all.</summary>
		public ArrayList AuthObjectIDs { get; set; }

		/// <summary>The HTML of the last listing.</summary>
		public string Html { get; private set; }

		public void DisplayList(object item)
		{
			StringBuilder body = new StringBuilder();
			if (AuthObjectIDs != null)
			{
				body.Append("<ul>");
				foreach (object id in AuthObjectIDs)
					body.Append("<li>").Append(WebUtility.HtmlEncode(Convert.ToString(id))).Append("</li>");
				body.Append("</ul>");
			}
			Show(item, body.ToString());
		}

		public void Display(object item)
		{
			Show(item, string.Empty);
		}

		public void Display(object item, object authorizationObject)
		{
			Show(item, "<p>" + WebUtility.HtmlEncode(NameOf(authorizationObject)) + "</p>");
		}

		private void Show(object item, string body)
		{
			Html = "<html><body><h1>" + WebUtility.HtmlEncode(NameOf(item)) + "</h1><p>"
				+ WebUtility.HtmlEncode(item == null ? string.Empty : item.GetType().Name) + "</p>" + body + "</body></html>";
			DeleteTempFile();
			m_TempFile = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".html");
			File.WriteAllText(m_TempFile, Html, Encoding.UTF8);
			m_View.Text = Html;
		}

		private static string NameOf(object o)
		{
			if (o == null) return string.Empty;
			var p = o.GetType().GetProperty("Name", typeof(string));
			return p != null ? (string)p.GetValue(o, null) : o.ToString();
		}

		public void DeleteTempFile()
		{
			if (m_TempFile != null && File.Exists(m_TempFile))
				File.Delete(m_TempFile);
			m_TempFile = null;
		}
	}
}
