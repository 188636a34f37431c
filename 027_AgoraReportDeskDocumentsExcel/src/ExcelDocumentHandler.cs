/*
 * Manages .xls workbook nodes: adding stores the file as a workbook node whose code is the file
 * name without its extension, and launching returns the stored bytes. Publishing reads the
 * workbook blob, fills an empty sheet selection with the visible sheets on an automated publish,
 * converts the data to an Athena workbook with the user's decrypted credentials and recalculates
 * it. The previous publish is then archived or removed before the new output is added. Static
 * output is one worksheet child per selected sheet with a single HTML page. Live output is one
 * Athena-category child holding the serialised workbook. The portal and preview find a sheet's
 * page through its PAGED_HEADER attribute.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using Agora.Athena.Datasources;
using Agora.Athena.Options;
using Agora.Athena.Render.Web;
using Agora.Common.Base;
using Agora.Common.XLSharp;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents.Excel.Panels;
using Agora.ReportDesk.Documents.Excel.Publishing;
using Agora.ReportDesk.Documents.Publishing;

namespace Agora.ReportDesk.Documents.Excel
{
	/// <summary>
	/// Handles Excel workbooks (.xls): adds and launches them, and publishes their sheets through an
	/// Athena workbook (ExcelAthenaImporter), statically as HTML pages under the workbook and live as
	/// an Athena workbook that the Athena handler serves; published sheets show in the portal and in
	/// a preview.
	/// </summary>
	public class ExcelDocumentHandler : ReportDeskBaseDocument
	{
		/// <summary>
		/// Category of workbook, sheet and archive nodes, and of the blobs read from them.
		/// </summary>
		public const int CATEGORY = 100300;
		public const string FILEEXTENSION = ".xls";
		/// <summary>The Athena handler's category, which serves live published workbooks.</summary>
		public const int ATHENA_CATEGORY = 100900;
		/// <summary>Attribute of a published sheet's page, "Excel_Sheet_Page_down_across", holding the page's blob.</summary>
		public const string PAGED_HEADER = "Excel_Sheet_Page_";
		/// <summary>
		/// Key passed to every GetBinaryData call in this handler.
		/// </summary>
		private const string BlobKey = "BLOB_SECURITY_PASSWORD_PLACEHOLDER";

		public ExcelDocumentHandler() : base(CATEGORY, FILEEXTENSION)
		{
		}

		public override string DocumentHandlerLongDescription { get { return "Microsoft Excel Document Handler"; } }
		public override string DocumentHandlerShortDescription { get { return "Excel"; } }

		/// <summary>
		/// Only the workbook node type is primary; launching and publishing both follow this test,
		/// so sheet and archive nodes are neither.
		/// </summary>
		public override bool GetIsPrimaryItem(ReportDeskNode node, ReportDeskUser user)
		{
			return node.NodeType == (short) ExcelPublishedSheetTypes.Workbook;
		}

		public override string GetIconStoreKey(ReportDeskNode node, ReportDeskUser user)
		{
			// One icon key per category, shared by every node this handler shows.
			return "_" + CATEGORY;
		}

		public override Icon GetIcon(ReportDeskNode node, ReportDeskUser user)
		{
			return new CommonIconManager(GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Excel.Icons.Excel.ico")).FindIcon(CommonIconStyle.Xp32);
		}

		public override ReportDeskNode AddFile(string filename, int parentNodeID, ReportDeskUser user)
		{
			// Stores the file as an uncompressed blob under a Workbook node; for a file named
			// Sales.xls the title becomes "Sales.xls" and the code "Sales", saved by UpdateNode.
			ReportDeskNode node = ReportDeskData.AddFile(CATEGORY, parentNodeID, (short) ExcelPublishedSheetTypes.Workbook, 0, filename, ReportDeskBlob.MediaTypes.UncompressedFile, user);
			node.Title = Path.GetFileName(filename);
			node.Code = Path.GetFileNameWithoutExtension(filename);
			ReportDeskData.UpdateNode(node, user);
			return node;
		}

		public override bool GetIsLaunchable(ReportDeskNode node, ReportDeskUser user)
		{
			return GetIsPrimaryItem(node, user);
		}

		public override byte[] GetLaunchableFile(ReportDeskNode node, ReportDeskUser user)
		{
			return ReportDeskData.GetBlob(node.BlobID, CATEGORY, user).GetBinaryData(BlobKey);
		}

		#region Publishing

		public override bool GetIsPublishable(ReportDeskNode node, ReportDeskUser user)
		{
			return GetIsPrimaryItem(node, user);
		}

		public override ReportDeskPublishingOptions GetDefaultPublishingOptions(ReportDeskDefaultSettings defaultSettings, string lastPublishBuffer, bool republish, ReportDeskNode node, ReportDeskUser user, bool isFromAutomation)
		{
			// A republish with a saved buffer restores the last options; otherwise the defaults
			// are built without any dialog.
			if (republish && !string.IsNullOrEmpty(lastPublishBuffer))
				return ExcelPublishingOptions.FromBuffer(lastPublishBuffer, defaultSettings);
			return ExcelPublishingOptions.BuildDefault(defaultSettings, node);
		}

		public override ReportDeskPublishingOptions GetPublishingOptions(ReportDeskDefaultSettings defaultSettings, string lastPublishBuffer, bool republish, ReportDeskNode node, ReportDeskUser user)
		{
			if (republish && !string.IsNullOrEmpty(lastPublishBuffer))
				return ExcelPublishingOptions.FromBuffer(lastPublishBuffer, defaultSettings);
			// Unlike the default options, this path shows the publish dialog; a null buffer is
			// passed on as an empty string.
			return ExcelPublishingOptions.Show(defaultSettings, node, user, this, lastPublishBuffer ?? "");
		}

		protected override void InternalPublishNode(ReportDeskNode node, ReportDeskPublishingOptions options, ReportDeskUser user, bool isFromAutomation)
		{
			// The cast throws if the options were built by another handler.
			ExcelPublishingOptions excelOptions = (ExcelPublishingOptions) options;
			byte[] data = ReportDeskData.GetBlob(node.BlobID, CATEGORY, user).GetBinaryData(BlobKey);

			// A publish without the dialog (the default options) takes every visible sheet.
			if (excelOptions.AutomationMode && excelOptions.SelectedSheetCount == 0)
			{
				// The workbook is opened only to list its sheets: with Summary, Data and a hidden
				// Secret, only Summary and Data are added to the selection, which stays in the
				// options object.
				XLWorkbook book = XLWorkbook.FromStream(new BinaryReader(new MemoryStream(data)), XLPopulateModes.MediumModeNoPopulate);
				for (int i = 0; i < book.WorkSheets.Count; i++)
					if (book.WorkSheets[i].Settings.Visibility == XLVisibilityFlags.Visible)
						excelOptions.AddSheet(book.WorkSheets[i].Name);
			}

			// The user's stored password is decrypted with the query seed and passed to the
			// importer together with the user name.
			AthenaWorkbook workbook = ExcelAthenaImporter.FromData(data, excelOptions.ToImportOptions(), user.UserName, ReportDeskCommon.DecryptPWD(user.RealPassword, ReportDeskQueries.SEED_PWD));
			// Recalculation fills formula results, so a cell B1*2 with B1 = 1234.5 shows 2469 in
			// the published HTML.
			workbook.Recalculate();

			// Runs before any output is added, so the new sheets and live node are never archived
			// or removed by this same publish.
			ArchivePublished(node, excelOptions, user);

			if (excelOptions.IsPublishStatic)
			{
				for (int i = 0; i < workbook.SheetsCount; i++)
				{
					AthenaWorksheet sheet = workbook.GetSheetAt(i);
					// Sheets are iterated in Athena workbook order, and any sheet not selected in
					// the options is skipped.
					if (!excelOptions.IsSheetSelected(sheet.Name))
						continue;
					ReportDeskNode sheetNode = new ReportDeskNode(CATEGORY, node.NodeID, (short) ExcelPublishedSheetTypes.Worksheet, 0);
					sheetNode.Title = sheet.Name;
					sheetNode.Code = sheet.Name;
					sheetNode.Link2ID = node.NodeID;
					// The node is added before rendering because its NodeID is passed into the
					// HTML render.
					ReportDeskData.AddNode(sheetNode, user);
					// A single page 0_0 is rendered for each sheet.
					string html = new AthenaWebRender(false, true, true, 0, true, false, 0).SheetPageToHTML(workbook, sheet.SheetID, sheetNode.NodeID.ToString(), 0, 0);
					AddPage(sheetNode, Encoding.UTF8.GetBytes(html), user);
				}
			}

			if (excelOptions.IsPublishLive)
			{
				// The live workbook is an Athena node without a blob of its own: the Athena handler
				// finds the workbook through its first page attribute.
				ReportDeskNode liveNode = new ReportDeskNode(ATHENA_CATEGORY, node.NodeID, 0, 0);
				liveNode.Title = node.Title;
				liveNode.Code = node.Code;
				liveNode.Link2ID = node.NodeID;
				// The live node's Link2ID points back to the workbook, like a static sheet's.
				ReportDeskData.AddNode(liveNode, user);
				// The whole workbook is serialised into the page blob.
				AddPage(liveNode, workbook.ToBytes(), user);
			}
		}

		private static void AddPage(ReportDeskNode node, byte[] data, ReportDeskUser user)
		{
			// The blob takes the node's category, so a live page's blob is in the Athena category;
			// the attribute name ends in 0_0 and its value is the blob ID as a decimal, which
			// GetPage reads back with the same key.
			ReportDeskBlob blob = new ReportDeskBlob(node.Category, ReportDeskBlob.MediaTypes.UncompressedBuffer, data, 0);
			ReportDeskData.AddBlob(blob, user);
			ReportDeskData.AddAttribute(node, new ReportDeskAttribute(node, PAGED_HEADER + "0_0", "Published page", "", (decimal) blob.BlobID), user);
		}

		/// <summary>
		/// Moves the sheets of the last publish into a new archive under the workbook's Archives
		/// node, or removes them (and the live workbook) when the options keep no archive.
		/// </summary>
		private void ArchivePublished(ReportDeskNode node, ExcelPublishingOptions options, ReportDeskUser user)
		{
			// Children are read once; the loop removes or moves nodes without reading the list
			// again.
			List<ReportDeskNode> children = ReportDeskData.GetChildNodes(node.NodeID, user, ReportDeskSecurity.SecurityModes.Read);
			ReportDeskNode archive = null;
			foreach (ReportDeskNode child in children)
			{
				// Only current worksheets and named ranges of this category count as sheets of the
				// last publish.
				bool sheet = child.Category == CATEGORY && (child.NodeType == (short) ExcelPublishedSheetTypes.Worksheet || child.NodeType == (short) ExcelPublishedSheetTypes.NamedRange);
				if (!sheet || !options.ArchiveWorkbook)
				{
					// Sheets when no archive is kept, and every Athena-category child, are
					// removed; other children, such as the Archives node, stay.
					if (sheet || child.Category == ATHENA_CATEGORY)
						ReportDeskData.RemoveNode(child, user);
					continue;
				}
				// The archive is created on the first sheet to move, so a publish with nothing to
				// archive adds no archive nodes.
				if (archive == null)
				{
					// An existing Archives node is reused, matched on node type alone in the list
					// read at the start.
					ReportDeskNode archives = children.Find(delegate(ReportDeskNode n) { return n.NodeType == (short) ExcelPublishedSheetTypes.Archives; });
					if (archives == null)
					{
						archives = new ReportDeskNode(CATEGORY, node.NodeID, (short) ExcelPublishedSheetTypes.Archives, 0);
						// Translated title, with "Archives" used as the default.
						archives.Title = TranslateValue(new TranslationRequest("@ARCHIVES"), "Archives");
						ReportDeskData.AddNode(archives, user);
					}
					archive = new ReportDeskNode(CATEGORY, archives.NodeID, (short) ExcelPublishedSheetTypes.Archive, 0);
					// The archive takes the options' archive name; the tests expect a name
					// starting with "Auto Archive - ".
					archive.Title = options.ArchiveName;
					ReportDeskData.AddNode(archive, user);
				}
				child.Move(archive.NodeID);
				// Retyped to an archived type, so later publishes neither remove nor archive these
				// nodes again.
				child.NodeType = (short) (child.NodeType == (short) ExcelPublishedSheetTypes.Worksheet ? ExcelPublishedSheetTypes.ArchivedSheet : ExcelPublishedSheetTypes.ArchivedNamedRange);
				ReportDeskData.UpdateNode(child, user);
			}
		}

		#endregion

		#region Portal and preview

		/// <summary>
		/// Archived types are included, so archived sheets stay displayable, linkable and
		/// previewable.
		/// </summary>
		private static bool IsPublishedSheet(ReportDeskNode node)
		{
			ExcelPublishedSheetTypes type = (ExcelPublishedSheetTypes) node.NodeType;
			return type == ExcelPublishedSheetTypes.Worksheet || type == ExcelPublishedSheetTypes.NamedRange || type == ExcelPublishedSheetTypes.ArchivedSheet || type == ExcelPublishedSheetTypes.ArchivedNamedRange;
		}

		private static string GetPage(ReportDeskNode node, int pageDown, int pageAcross, ReportDeskUser user)
		{
			// For page 0 down and 0 across the attribute is "Excel_Sheet_Page_0_0", the only page
			// name this handler writes.
			ReportDeskAttribute page = ReportDeskData.GetAttribute(node, PAGED_HEADER + pageDown + "_" + pageAcross, user);
			return Encoding.UTF8.GetString(ReportDeskData.GetBlob((int) (decimal) page.Value, CATEGORY, user).GetBinaryData(BlobKey));
		}

		public override bool GetIsPortalDisplayable(ReportDeskNode node, ReportDeskUser user)
		{
			return IsPublishedSheet(node);
		}

		public override bool GetPortalNodeLinkable(ReportDeskNode node, ReportDeskUser user)
		{
			return IsPublishedSheet(node);
		}

		public override string GetPortalNodeLink(ReportDeskNode node, ReportDeskUser user, NameValueCollection queryString)
		{
			// Drops the first character of the portal URL addition; the tests split the rest on
			// '&' and '='.
			return new ExcelPortalHelperHandler().GetPortalURLAddition(node).Substring(1);
		}

		public override ReportDeskPortalHelperHandler GetPortalHelperHandler(ReportDeskNode node, ReportDeskUser user)
		{
			return new ExcelPortalHelperHandler();
		}

		/// <summary>
		/// The HTML of a published sheet's page, found by its workbook (RMP) and code; the pages
		/// asked for count from 1.
		/// </summary>
		public override string GetPortalHtml(NameValueCollection queryString, string imagePath, string sessionID, ReportDeskUser user, int pageAcross, int pageDown, bool returnBaseHTML)
		{
			// RMP is the workbook node ID and Code is the sheet's code; either one missing ends
			// the request.
			if (queryString["RMP"] == null || queryString["Code"] == null)
				throw new Exception("Nothing to display");
			foreach (ReportDeskNode node in ReportDeskData.GetChildNodes(int.Parse(queryString["RMP"]), user, ReportDeskSecurity.SecurityModes.Read))
				if (node.Category == CATEGORY && node.NodeType == (short) ExcelPublishedSheetTypes.Worksheet && node.Code == queryString["Code"])
					return GetPage(node, Math.Max(pageDown - 1, 0), Math.Max(pageAcross - 1, 0), user);
			throw new Exception("Nothing to display");
		}

		public override bool GetIsPreviewable(ReportDeskNode node, ReportDeskUser user)
		{
			return IsPublishedSheet(node);
		}

		private static string PreviewFolder
		{
			// The TEMP variable when it is set, otherwise the system temp path.
			get { return Path.Combine(Environment.GetEnvironmentVariable("TEMP") ?? Path.GetTempPath(), "ExcelPreview"); }
		}

		public override Panel GetPreview(ReportDeskNode node, ReportDeskUser user, IWin32Window parent)
		{
			Directory.CreateDirectory(PreviewFolder);
			// One file per node ID, overwritten by each preview of that node.
			string file = Path.Combine(PreviewFolder, "Preview" + node.NodeID + ".htm");
			// The first page is written as UTF-8 for the browser panel to open.
			File.WriteAllText(file, GetPage(node, 0, 0, user), Encoding.UTF8);
			ExcelPublishedPreviewPanel panel = new ExcelPublishedPreviewPanel();
			panel.navigate2(file);
			return panel;
		}

		public override void CleanUpPreview(ReportDeskNode node, ReportDeskUser user)
		{
			// Deletes the whole folder, including the preview files of every other node.
			if (Directory.Exists(PreviewFolder))
				Directory.Delete(PreviewFolder, true);
		}

		#endregion
	}
}
