/*
 * Drives the URL document handler end to end against a test repository. A written .url shortcut is
 * added, given an icon, previewed and served to the portal. A new link is also created through the
 * handler's dialog, which an idle-time handler either answers or cancels.
 */
using System;
using System.Collections.Specialized;
using System.Text;
using System.Windows.Forms;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents.URL;
using NUnit.Framework;

namespace Agora.ReportDesk.Documents.Tests
{
	/// <summary>
	/// WinForms dialogs and the WebBrowser control need a single-threaded apartment.
	/// </summary>
	[TestFixture, Apartment(System.Threading.ApartmentState.STA)]
	public class URLDocumentHandlerTests
	{
		private ReportDeskUser _admin;

		[OneTimeSetUp]
		public void CreateRepository()
		{
			_admin = ReportDeskRepository.Create("agora_reportdesk_url_test");
		}

		[Test]
		public void AddedShortcut_IsPreviewedAndShownInThePortal()
		{
			string file = ReportDeskRepository.WriteFile("Intranet.url", Encoding.ASCII.GetBytes(
				"[InternetShortcut]\r\nURL=http://127.0.0.1:9/a?b=1&c=2\r\nIconFile=/nonexistent/site.ico\r\nIconIndex=3\r\n"));
			ReportDeskBaseDocument handler = ReportDeskDocuments.getDocument(file);
			Assert.IsInstanceOf<URLDocumentHandler>(handler);

			ReportDeskNode node = handler.AddFile(file, 0, _admin);

			Assert.AreEqual("Intranet", node.Title);
			// The icon store key joins IconFile and IconIndex with an underscore:
			// "/nonexistent/site.ico" and 3 give "/nonexistent/site.ico_3".
			Assert.AreEqual("/nonexistent/site.ico_3", handler.GetIconStoreKey(node, _admin));
			Assert.IsNotNull(handler.GetIcon(node, _admin));
			Panel preview = handler.GetPreview(node, _admin, null);
			Assert.IsInstanceOf<WebBrowser>(preview.Controls[0]);
			handler.CleanUpPreview(node, _admin);
			NameValueCollection query = new NameValueCollection();
			query["DisplayID"] = node.NodeID.ToString();
			Assert.AreEqual(node.NodeID, handler.GetPortalTreeNode(query, _admin, 0).NodeID);
			// The & in the query is written as &amp; inside the iframe's src attribute.
			Assert.AreEqual("<iframe frameborder=0 src=\"http://127.0.0.1:9/a?b=1&amp;c=2\" width=100% height=100%></iframe>",
				handler.GetPortalHtml(query, "", "S1", _admin, 0, 0, true));
		}

		[Test]
		public void NewLink_TakesTheEnteredAddressOrIsCancelled()
		{
			ReportDeskBaseDocument handler = ReportDeskDocuments.getDocument(".url");
			string answer = "http://127.0.0.1:9/new";
			EventHandler idle = null;
			// Runs while the dialog's modal loop is idle; the first visible frmNewURL is either
			// cancelled or filled in and confirmed.
			idle = delegate
			{
				foreach (Form f in Application.OpenForms)
				{
					if (!(f is frmNewURL) || !f.Visible) continue;
					// Idle fires again and again, so the handler unhooks itself at once and
					// answers just one dialog; it is hooked again before the second CreateNew.
					Application.Idle -= idle;
					if (answer == null)
						f.DialogResult = DialogResult.Cancel;
					else
					{
						f.Controls.Find("txtURL", true)[0].Text = answer;
						((Button)f.Controls.Find("cmdOK", true)[0]).PerformClick();
					}
					return;
				}
			};
			Application.Idle += idle;

			ReportDeskNode node = handler.CreateNew("Home", 0, _admin);

			Assert.AreEqual("http://127.0.0.1:9/new", ((URLDocumentHandler)handler).GetItem(node, _admin).URL);
			answer = null;
			Application.Idle += idle;
			// Assert.Throws expects exactly Exception, not a derived type, when the cancelled
			// dialog makes CreateNew give up.
			Assert.Throws<Exception>(() => handler.CreateNew("Nothing", 0, _admin));
		}
	}
}
