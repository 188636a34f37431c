/*
 * Lets the report desk store Internet Shortcut (.url) files as nodes, preview them and show them
 * in the portal. AddFile and CreateNew both pack a URLItem into an uncompressed blob, add the
 * blob, then add a node whose BlobID points at it. GetItem reverses this, and the icon, preview
 * and portal methods all start from GetItem. Previews share one static WebBrowser that GetPreview
 * moves into each new panel and CleanUpPreview blanks. Portal links carry the node ID as
 * DisplayID, which the portal methods parse back.
 */
namespace Agora.ReportDesk.Documents.URL
{
	using System;
	using System.IO;
	using System.Text;
	using System.Collections.Specialized;
	using System.Drawing;
	using System.Windows.Forms;
	using System.Resources;
	using System.Runtime.InteropServices;
	using System.Net;

	using Agora.ReportDesk.Data;
	using Agora.ReportDesk.Common;

	/// <summary>
	/// Summary description for URLDocumentHandler.
	/// </summary>
	public class URLDocumentHandler : ReportDeskBaseDocument
	{
		private const Int32 CATEGORY = 101100;		// Begin numbering categories at 101100
		private const string FileExtension = ".url";
		/// <summary>
		/// Shared by every handler instance and created on the first preview; it is reused rather
		/// than disposed, so only one preview page is live at a time.
		/// </summary>
		private static WebBrowser _webBrowser;

		public URLDocumentHandler()
		: base(CATEGORY, FileExtension)
		{
		}

		public override string DocumentHandlerDeveloper
		{
			get
			{
				return "Example Software";
			}
		}

		public override Version DocumentVersion
		{
			get
			{
				return new Version(1, 0, 0);
			}
		}

		public override string DocumentHandlerShortDescription
		{
			get
			{
				return "URL";
			}
		}

		public override string DocumentHandlerLongDescription
		{
			get
			{
				return "URL Document Handler";
			}
		}

		public override bool GetIsPrimaryItem(ReportDeskNode node, ReportDeskUser user)
		{
			return true;
		}

		/// <summary>
		/// Reads the shortcut file as text in the system default encoding and keeps only the URL,
		/// IconFile and IconIndex keys; section headers and other keys are ignored.
		/// </summary>
		public override ReportDeskNode AddFile(string filename, int parentNodeID, ReportDeskUser user)
		{
			StringReader reader = new StringReader(Encoding.Default.GetString(ReportDeskCommon.GetBinaryData(filename)));
			string line;
			string lhs, rhs;

			// Parse Internet Shortcut (URL) file
			URLItem item = new URLItem();
			while (reader.Peek() > 0)
			{
				line = reader.ReadLine();
				if (line.IndexOf('=') != -1)
				{
					lhs = line.Substring(0, line.IndexOf('='));
					rhs = line.Substring(line.IndexOf('=') + 1);

					switch (lhs)
					{
						case "URL":
							item.URL = rhs;
							break;
						case "IconFile":
							item.IconResourceFile = rhs;
							break;
						case "IconIndex":
							// A non-numeric IconIndex makes int.Parse throw, so the import fails
							// before any blob or node is stored.
							item.IconResourceIndex = int.Parse(rhs);
							break;
					}
				}
			}

			// Store URL as a BLOB
			ReportDeskBlob blob = new ReportDeskBlob(Category, ReportDeskBlob.MediaTypes.UncompressedBuffer, item.ToBytes(), 0);
			// The blob is added before the node is built, because the node links to it through
			// blob.BlobID.
			ReportDeskData.AddBlob(blob, user);

			// Create a new ReportDeskData node
			ReportDeskNode node = new ReportDeskNode(Category, parentNodeID, (short)0, (short)0);
			// A path such as "C:\links\News.url" gives "News" for both Title and Code.
			node.Title = Path.GetFileNameWithoutExtension(filename);
			node.Code = Path.GetFileNameWithoutExtension(filename);
			node.BlobID = blob.BlobID;
			ReportDeskData.AddNode(node, user);

			return node;
		}

		public URLItem GetItem(ReportDeskNode node, ReportDeskUser user)
		{
			ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, Category, user);

			return URLItem.FromBytes(blob.GetBinaryData("BLOB_SECURITY_PASSWORD_PLACEHOLDER"));
		}

		public override string GetIconStoreKey(ReportDeskNode node, ReportDeskUser user)
		{
			URLItem item = GetItem(node, user);

			// Items with the same icon file and index share a key: "C:\icons.dll" with index 3
			// gives "C:\icons.dll_3", and every item with no icon file and index 0 gives "_0".
			return item.IconResourceFile + "_" + item.IconResourceIndex;
		}

		public override Icon GetIcon(ReportDeskNode node, ReportDeskUser user)
		{
			URLItem item = GetItem(node, user);

			return item.GetIcon();
		}

		public override bool GetIsPreviewable(ReportDeskNode node, ReportDeskUser user)
		{
			return true;
		}

		public override Panel GetPreview(ReportDeskNode node, ReportDeskUser user, IWin32Window parent)
		{
			Panel pnlPreview = new Panel();
			// The browser is created once and fills its container; each call then moves that same
			// control into a fresh panel, so earlier panels lose it.
			if (_webBrowser == null)
			{
				_webBrowser = new WebBrowser();
				_webBrowser.Dock = DockStyle.Fill;
			}

			URLItem item = GetItem(node, user);
			_webBrowser.Navigate(item.URL);

			pnlPreview.Controls.Clear();
			pnlPreview.Controls.Add(_webBrowser);

			return pnlPreview;
		}

		public override void CleanUpPreview(ReportDeskNode node, ReportDeskUser user)
		{
			if (_webBrowser != null)
			{
				// Navigating to about:blank stops the previewed page but keeps the browser for the
				// next preview.
				_webBrowser.Navigate("about:blank");
			}
		}

		#region Creatable Information

		public override string CreatableName
		{
			get
			{
				return "URL";
			}
		}

        public override string CreatedFileExtension
        {
            get
            {
                return FileExtension;
            }
        }

        public override System.Drawing.Image CreateIcon
		{
			get
			{
				return URLItem.DefaultIcon.ToBitmap();
			}
		}


		public override bool IsCreatable
		{
			get
			{
				return true;
			}
		}

		public override bool LaunchAfterCreate
		{
			get
			{
				return false;
			}
		}


		public override ReportDeskNode CreateNew(string title, int parentNodeID, ReportDeskUser user)
		{
			frmNewURL dlgURL = new frmNewURL(title);
			Form formNew = dlgURL;
			this.FireRequestEngineFormTranslation(formNew);

			TranslationRequest request = new TranslationRequest("@URL_ENT_DET%");
			request.AddParameter(title, false);
			dlgURL.Text = this.TranslateValue(request, "Enter URL details for '" + title + "'");

			// Cancelling throws, so the caller gets no node and nothing is stored.
			if (dlgURL.ShowDialog() == DialogResult.Cancel)
			{
				throw new System.Exception("");
			}

			// Only the URL is set; the empty icon file makes GetIcon fall back to DefaultIcon.
			URLItem item = new URLItem();
			item.URL = dlgURL.SelectedURL;

			// Store URL as a BLOB
			ReportDeskBlob blob = new ReportDeskBlob(Category, ReportDeskBlob.MediaTypes.UncompressedBuffer, item.ToBytes(), 0);
			ReportDeskData.AddBlob(blob, user);

			// Create a new ReportDeskData node
			ReportDeskNode node = new ReportDeskNode(Category, parentNodeID, (short)0, (short)0);
			node.Title = title;
			node.Code = title;
			node.BlobID = blob.BlobID;
			ReportDeskData.AddNode(node, user);

			return node;
		}

		#endregion

		#region Portal Support

		public override bool GetIsPortalDisplayable(ReportDeskNode node, ReportDeskUser user)
		{
			return true;
		}

		public override bool GetPortalNodeLinkable(ReportDeskNode node, ReportDeskUser user)
		{
			return true;
		}

		public override string GetPortalNodeLink(ReportDeskNode node, ReportDeskUser user, NameValueCollection queryString)
		{
			// Node 42 yields "DisplayID=42", the value GetPortalTreeNode and GetPortalHtml parse
			// back.
			return "DisplayID=" + node.NodeID;
		}

		public override string GetPortalNodeTreeImage(ReportDeskNode node, bool hasChildren, bool expanded)
		{
			return "Images/DocumentBased/URL/URL.gif";
		}

		/// <summary>
		/// This function returns the node referenced by the DisplayID value of the query string.
		/// </summary>
		public override ReportDeskNode GetPortalTreeNode(NameValueCollection queryString, ReportDeskUser user, int index)
		{
			// int.Parse throws when DisplayID is missing or not a number, as does the same step in
			// GetPortalHtml.
			int nodeId = int.Parse(queryString["DisplayID"]);
			return ReportDeskData.GetNode(nodeId, CATEGORY, user, ReportDeskSecurity.SecurityModes.Read);
		}

		/// <summary>
		/// This function produces the on-screen HTML that is displayed in the portal.
		/// </summary>
		public override string GetPortalHtml(NameValueCollection queryString, string imagePath, string sessionID, ReportDeskUser user, int pageAcross, int pageDown, bool returnBaseHTML)
		{
			int nodeId = int.Parse(queryString["DisplayID"]);
			ReportDeskNode node = ReportDeskData.GetNode(nodeId, CATEGORY, user, ReportDeskSecurity.SecurityModes.Read);
			URLItem item = GetItem(node, user);

			string url = "about:blank";
			Uri uri;
			if (Uri.TryCreate(item.URL, UriKind.Absolute, out uri) &&
				(uri.Scheme == Uri.UriSchemeHttp || uri.Scheme == Uri.UriSchemeHttps || uri.Scheme == Uri.UriSchemeFtp))
			{
				url = uri.AbsoluteUri;
			}

			StringBuilder sb = new StringBuilder();
			sb.Append("<iframe frameborder=0 src=\"");
			// HTML-encoding keeps characters such as quotes in the URL inside the src attribute.
			sb.Append(WebUtility.HtmlEncode(url));
			sb.Append("\" width=100% height=100%></iframe>");

			return sb.ToString();
		}
		#endregion
	}
}
