/*
 * Lets the report desk store, save, update, preview and show PDF documents on its web portal,
 * keeping each document as the blob of a node. Every file operation fetches the node's blob
 * through ReportDeskData, then writes it to disk, replaces its bytes from a file, or creates a new
 * node. Portal links put the node ID into the query string as DisplayID or TreeDisplayID, and
 * GetPortalHtml and GetPortalTreeNode parse it back. Desktop preview shares one static form across
 * calls: GetPreview creates or reuses it, and CleanUpPreview disposes it and deletes the
 * TEMP\PDFPreview folder.
 */
using System;
using System.Collections.Specialized;
using System.IO;
using System.Windows.Forms;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents;

namespace Agora.ReportDesk.Documents.PDF 
{
	public sealed class PDFDocumentHandler : ReportDeskBaseDocument 
	{
		public const string FILEEXTENSION = ".pdf";
		/// <summary>
		/// Passed to the base constructor and used by AddFile, GetPortalHtml and GetPortalTreeNode,
		/// so nodes are created and read under this category.
		/// </summary>
		public const int CATEGORY = 100200;

		/// <summary>
		/// Static, so all handler instances share one preview form; GetPreview creates it on first
		/// use and CleanUpPreview disposes it and sets it back to null.
		/// </summary>
		private static frmPreview _previewForm = null;

		public PDFDocumentHandler() 
			: base(CATEGORY, FILEEXTENSION) 
		{ 
		}
		
		public override string GetIconStoreKey(ReportDeskNode node, ReportDeskUser user) 
		{   
			// With Category 100200 the key is "100200_.pdf".
			return Category + "_" + FILEEXTENSION;  
		}

		public override System.Drawing.Icon GetIcon(ReportDeskNode node, ReportDeskUser user) 
		{
			// Uses the shell icon when .pdf is a defined extension; otherwise it loads the
			// embedded resource icon in Xp32 style.
			if (ReportDeskCommon.IsExtensionDefined(FILEEXTENSION)) 
			{
				return IconHandler.IconFromExtensionShell(FILEEXTENSION, IconSize.Large);
			}
			return new Agora.Common.Base.CommonIconManager(
				GetType().Assembly.GetManifestResourceStream(
				"Agora.ReportDesk.Documents.PDF.Icons.PDF.ico")).FindIcon(
					Agora.Common.Base.CommonIconStyle.Xp32);
		}

		public override bool GetIsLaunchable(ReportDeskNode node, ReportDeskUser user) 
		{
			return true;
		}

		public override byte[] GetLaunchableFile(ReportDeskNode node, ReportDeskUser user) 
		{
			ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, node.Category, user);
			return blob.GetBinaryData("BLOB_SECURITY_PASSWORD_PLACEHOLDER");
		}

		public override bool GetIsSaveable(ReportDeskNode node, ReportDeskUser user) 
		{
			return true;
		}

		public override string GetSaveableFilters(ReportDeskNode node, ReportDeskUser user) 
		{
			return "All PDF Files(*.pdf)|*.pdf";
		}

		public override void SaveFileHere(string filename, ReportDeskNode node, ReportDeskUser user) 
		{
			ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, node.Category, user);
			ReportDeskCommon.WriteDataToFile(blob, filename, "BLOB_SECURITY_PASSWORD_PLACEHOLDER");
		}

		public override bool GetIsUpdateable(ReportDeskNode node, ReportDeskUser user) 
		{
			return true;
		}

		public override string GetUpdateableFilters(ReportDeskNode node, ReportDeskUser user) 
		{
			// Same filter as saving, so updates accept the same *.pdf files that saves offer.
			return GetSaveableFilters(node, user);
		}

		public override void UpdateWithFile(string filename, ReportDeskNode node, ReportDeskUser user) 
		{
			ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, node.Category, user);
			// Replaces the blob's content with the raw file bytes, marked as uncompressed; nothing
			// is stored until UpdateBlob runs.
			blob.SetBinaryData(ReportDeskBlob.MediaTypes.UncompressedFile, ReportDeskCommon.GetBinaryData(filename));
			ReportDeskData.UpdateBlob(blob, user);			
		}

		public override ReportDeskNode AddFile(string filename, int parentNodeID, ReportDeskUser user) 
		{
			ReportDeskNode returned = ReportDeskData.AddFile(CATEGORY, parentNodeID, 0, 0, filename, ReportDeskBlob.MediaTypes.UncompressedFile, user);
			// For "C:\r\Q1.pdf", Title becomes "Q1.pdf" and Code becomes "Q1"; UpdateNode is
			// needed to store these on the node that AddFile returned.
			returned.Title = Path.GetFileName(filename);
			returned.Code = Path.GetFileNameWithoutExtension(filename);
			ReportDeskData.UpdateNode(returned, user);
			return returned;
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
				return new Version(1,0,1);
			}
		}

		public override string DocumentHandlerShortDescription 
		{
			get 
			{
				return "Adobe PDF";
			}
		}

		public override string DocumentHandlerLongDescription 
		{
			get 
			{
				return "Adobe PDF Document Handler";
			}
		}

		public override bool GetIsPrimaryItem(ReportDeskNode node, ReportDeskUser user) 
		{			
			return true;
		}

		public override bool GetIsPortalDisplayable(ReportDeskNode node, ReportDeskUser user) 
		{
			return true;
		}

		public override ReportDeskPortalHelperHandler GetPortalHelperHandler(ReportDeskNode node, ReportDeskUser user) 
		{
			return new PDFPortalHelper();
		}

		public override bool GetPortalNodeLinkable(ReportDeskNode node, ReportDeskUser user) 
		{
			return true;
		}
		
		public override string GetPortalNodeLink(ReportDeskNode node, ReportDeskUser user, System.Collections.Specialized.NameValueCollection queryString) 
		{
			// For node 42 this gives "DisplayID=42", the key GetPortalHtml reads back.
			return "DisplayID=" + node.NodeID;
		}

		public override string GetPortalHtml(NameValueCollection queryString, string imagePath, string sessionID, ReportDeskUser user, int pageAcross, int pageDown, bool returnBaseHTML) 
		{
			string displayID = queryString["DisplayID"];
			if (displayID == null) 
			{
				throw new Exception("Nothing to display");
			}
			// A missing key throws above; a non-numeric value makes int.Parse throw a
			// FormatException.
			int nodeID = int.Parse(displayID);
			ReportDeskNode node = ReportDeskData.GetNode(nodeID, CATEGORY, user, ReportDeskSecurity.SecurityModes.Read);
			ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, node.Category, user);
			// GetFileName drops any path parts from the title, and a null title yields ".pdf"
			// after the check below.
			string filename = Path.GetFileName(node.Title ?? "");
			// The check ignores case: "Report.PDF" stays as it is, and "Report" becomes
			// "Report.pdf".
			if (!filename.ToLower().EndsWith(FILEEXTENSION)) 
			{
				filename += FILEEXTENSION;
			}
			ReportDeskCommon.WriteDataToFile(blob.GetBinaryData("BLOB_SECURITY_PASSWORD_PLACEHOLDER"), imagePath + filename);
			// The file name is URL-escaped so names with spaces still work in the iframe src.
			return "<iframe src=\"Images/SessionBased/" + sessionID + "/" + Uri.EscapeDataString(filename) + "\" width=100% height=100%></iframe>";
		}

		public override ReportDeskNode GetPortalTreeNode(NameValueCollection queryString, ReportDeskUser user, int index) 
		{
			// Matches the fragment that PDFPortalHelper.GetPortalTreeReferenceURLPart adds.
			string displayID = queryString["TreeDisplayID"];
			if (displayID == null) 
			{
				throw new Exception("Failed To Find Tree Node");
			}
			int nodeID = int.Parse(displayID);
			return ReportDeskData.GetNode(nodeID, CATEGORY, user, ReportDeskSecurity.SecurityModes.Read);

		}

		public override string GetPortalNodeTreeImage(ReportDeskNode node, bool hasChildren, bool expanded) 
		{
			return "Images/DocumentBased/PDF/PDF.gif";
		}
        
        public override bool GetIsPreviewable(ReportDeskNode node, ReportDeskUser user)
        {
            return true;
        }

        public override void CleanUpPreview(ReportDeskNode node, ReportDeskUser user)
        {
			try
			{
				// If no preview was made, there is nothing to dispose or delete.
				if (_previewForm == null) 
				{
					return;
				}
				// The browser is disposed before the form, and then the static field is cleared so
				// the next GetPreview builds a new form.
				_previewForm.getWebBrowser().Dispose();
				_previewForm.Dispose();
				_previewForm = null;
				if (Directory.Exists(Environment.GetEnvironmentVariable("TEMP") + "\\PDFPreview"))
				{
					try
					{
						// Deletes the folder and everything in it; errors, such as a file still in
						// use, are ignored.
						Directory.Delete(Environment.GetEnvironmentVariable("TEMP") + "\\PDFPreview", true);
					}
					catch (Exception)
					{
					}
				}
			}
			catch (Exception)
			{
			}
        }

        public override Panel GetPreview(ReportDeskNode node, ReportDeskUser user, IWin32Window parent)
        {
			HtmlHelper helper = new HtmlHelper();
			string filename = "";
			string actualPDF = "";
			if (_previewForm == null) 
			{
				_previewForm = new frmPreview();
			}
			// The unique ID keeps repeated previews from overwriting one another's files.
			actualPDF = 
				Environment.GetEnvironmentVariable("TEMP")
				+ "\\PDFPreview\\Preview" 
				+ ReportDeskCommon.UniqueID() 
				+ FILEEXTENSION;
			ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, node.Category, user);
			ReportDeskCommon.WriteDataToFile(blob, actualPDF, "BLOB_SECURITY_PASSWORD_PLACEHOLDER");

			helper.startPage();
				helper.startBody(0,0,0,0);
				// The wrapper page embeds the PDF through its local file path.
				helper.add("<iframe src=\"" + actualPDF + "\" width=100% height=100%></iframe>");
				helper.endBody();
			helper.endPage();
			filename = ReportDeskCommon.WriteDataToTempFile(helper.ToString(), ".htm", "PDFPreview");
			Panel returnValue = new Panel();
			_previewForm.navigate2(filename);
			// The form's browser control is moved into the returned panel; CleanUpPreview later
			// disposes that same browser.
			returnValue.Controls.Add(_previewForm.getWebBrowser());
			return returnValue;
        }

    }
}
