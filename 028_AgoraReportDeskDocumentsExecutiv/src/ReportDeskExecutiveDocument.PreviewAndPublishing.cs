/*
 * Builds the preview and icons for the nodes of this document, and publishes its archives into the
 * node tree. GetPreview gathers a header, a page and a footer from stored blobs into one HTML page
 * in a temp folder. It writes the page's images beside that page and shows it in a reused preview
 * form. InternalPublishNode first builds the new children under a temporary holder node through
 * PublishArchive and the recursive PublishSheet. Only then does it move them onto the published
 * node, remove the old children, rebuild the drill profiles and clean up the holder and temp data.
 * _relativeMountPoint is set at the start of a publish and stamped as Link2ID on every node
 * created during it.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.IO;
using System.Drawing;
using System.Text;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using System.Xml.Serialization;
using Agora.Common.Base;
using Agora.ReportDesk.Documents.Publishing;
using Agora.ReportDesk.Documents.DrillThrough;
using Agora.ReportDesk.Documents.Executive.Publishing;
using Agora.ReportDesk.Documents.Executive.Forms;
using Agora.ReportDesk.Documents.Executive.Debug;

namespace Agora.ReportDesk.Documents.Executive
{
	//////////////////////////////////
	//////////////////////////////////
	/// <summary>
	/// Main ReportDocument for the Vision Executive Document Provider
	/// </summary>
	public partial class ReportDeskExecutiveDocument
		: ReportDeskBaseDocument, ReportDeskSettingsHandler
	{
		/// <summary>
		/// Key used to read the stored blob data
		/// </summary>
		private const string BLOB_DATA_KEY = "BLOB_SECURITY_PASSWORD_PLACEHOLDER";

		#region "Preview"

		//////////////////////////////////
		//////////////////////////////////
		/// <summary>
		/// Gets a Panel that is used to preview the given node
		/// </summary>
		/// <param name="node">Node to Preview</param>
		/// <param name="user">User to preview for</param>
		/// <param name="parent">Parent</param>
		/// <returns>Panel for Preview</returns>
		public override System.Windows.Forms.Panel GetPreview(
			ReportDeskNode node,
			ReportDeskUser user,
			IWin32Window parent)
		{
			string fileName = null;
			int ii, jj;

			ReportDeskAttribute att = null;
			ReportDeskBlob mainBlob = null;
			int imageCount, size;

			//Deleting all TEMP files to make Room for New Files
			if (Directory.Exists(Environment.GetEnvironmentVariable("TEMP") + "\\ExecPreview"))
			{
				try
				{
					// The whole ExecPreview folder goes, with the page and images of the last
					// preview. A failure, such as a file still in use, is ignored and the new
					// files are written over what is left.
					Directory.Delete(Environment.GetEnvironmentVariable("TEMP") + "\\ExecPreview", true);
				}
				catch (Exception)
				{
				}
			}

			// The settings say which page to show. They are clamped to the node's own bounds
			// below, and both are forced to 1 when the node has its own blob.
			int pageRow = _settings.PreviewPageRow;
			int pageCol = _settings.PreviewPageColumn;

			HtmlHelper hh = new HtmlHelper();
			// Blobs are decoded as UTF-8 below, so the page declares that charset for the browser.
			hh.addMetaData("http-equiv=\"Content-Type\" content=\"text/html; charset=UTF-8\"");

			hh.startPage();
			hh.startBody(0, 0, 0, 0);

			try
			{
				att = ReportDeskData.GetAttribute(node, "Sheet Header", user);
				// The header attribute's Value is a blob ID. Any failure, such as a missing
				// attribute or blob, leaves the preview without a header. The placeholder becomes
				// a relative path into the Images folder, where the header and footer images are
				// written further down.
				hh.add(System.Text.Encoding.UTF8.GetString(ReportDeskData.GetBlob((int)(decimal)att.Value, CATEGORY, user).GetBinaryData(BLOB_DATA_KEY)).Replace("[USER_SESSION_INDEX]", @"Images\ReportDeskPreview\"));
			}
			catch (Exception)
			{
			}

			if (node.BlobID == 0)
			{
				// Example: with settings of row 3, column 5 and a node with Other 2 and Other2 4,
				// the attribute read is "Page (2,4)".
				if (pageCol > node.Other2)
					pageCol = node.Other2;
				if (pageRow > node.Other)
					pageRow = node.Other;

				try
				{
					att = ReportDeskData.GetAttribute(node, "Page (" + pageRow + "," + pageCol + ")", user);

					// A Value of zero or less means no blob for this page. mainBlob then stays
					// null and no page images are written later.
					if ((int)(decimal)att.Value > 0)
					{
						mainBlob = ReportDeskData.GetBlob((int)(decimal)att.Value, CATEGORY, user);
						// The page blob's placeholder becomes "ReportDeskPreview", not the Images
						// path used for the header and footer.
						hh.add(System.Text.Encoding.UTF8.GetString(mainBlob.GetBinaryData(BLOB_DATA_KEY)).Replace("[USER_SESSION_INDEX]", "ReportDeskPreview"));
					}
				}
				catch (Exception)
				{
				}
			}
			else
			{
				pageCol = 1;
				pageRow = 1;
				// Unlike the page branch, this read has no try, so a failure to load the node's
				// own blob leaves GetPreview with an exception.
				mainBlob = ReportDeskData.GetBlob(node.BlobID, node.Category, user);
				hh.add(System.Text.Encoding.UTF8.GetString(mainBlob.GetBinaryData(BLOB_DATA_KEY)).Replace("[USER_SESSION_INDEX]", "ReportDeskPreview"));
			}

			try
			{
				att = ReportDeskData.GetAttribute(node, "Sheet Footer", user);
				hh.add(System.Text.Encoding.UTF8.GetString(ReportDeskData.GetBlob((int)(decimal)att.Value, CATEGORY, user).GetBinaryData(BLOB_DATA_KEY)).Replace("[USER_SESSION_INDEX]", @"Images\ReportDeskPreview\"));
			}
			catch (Exception)
			{
			}

			hh.endBody();
			hh.endPage();

			// The HTML is written under the ExecPreview temp folder. The images written next go to
			// its Images\ReportDeskPreview subfolder, which is where the replaced placeholders
			// point.
			fileName = ReportDeskCommon.WriteDataToTempFile(hh.ToString(), ".htm", "ExecPreview");

			imageCount = 0;

			String fqdn = "";

			// The page blob's Other is read here as its image count, before mainBlob is reused for
			// image blobs inside the loop.
			imageCount = mainBlob != null ? mainBlob.Other : 0;

			if (imageCount > 0)
			{
				// Page images are numbered from 1, as "Page (r,c) Image 1", while the header and
				// footer images below are numbered from 0.
				for (jj = 1; jj <= imageCount; jj++)
				{
					try
					{
						att = ReportDeskData.GetAttribute(node, "Page (" + pageRow + "," + pageCol + ") Image " + jj, user);
						// The attribute's Other holds the image's relative path. Forward slashes
						// become backslashes so they form subfolders under the preview folder.
						fqdn = att.Other;

						if ((int)(decimal)att.Value > 0)
						{
							mainBlob = ReportDeskData.GetBlob((int)(decimal)att.Value, CATEGORY, user);
							// Each image is wrapped in its own try, so one missing image does not
							// stop the others from being written.
							ReportDeskCommon.WriteDataToFile(mainBlob.GetBinaryData(BLOB_DATA_KEY),
								Environment.GetEnvironmentVariable("TEMP") + @"\ExecPreview\Images\ReportDeskPreview\" + fqdn.Replace("/", "\\"));
						}
					}
					catch (Exception)
					{
					}
				}
			}

			try
			{
				att = ReportDeskData.GetAttribute(node, "Header Footer Image Count", user);
				// If the count attribute cannot be read, the outer catch skips all header and
				// footer images.
				imageCount = (int)(decimal)att.Value;

				for (ii = 0; ii < imageCount; ii++)
				{
					try
					{
						att = ReportDeskData.GetAttribute(node, "Header Footer " + ii, user);
						size = (int)(decimal)att.Value;
						fqdn = att.Other;
						mainBlob = ReportDeskData.GetBlob(size, CATEGORY, user);
						
						// Unlike page images, these paths are used as stored, with no slash
						// conversion.
						ReportDeskCommon.WriteDataToFile(mainBlob.GetBinaryData(BLOB_DATA_KEY),
							Environment.GetEnvironmentVariable("TEMP") + @"\ExecPreview\Images\ReportDeskPreview\" + fqdn);
					}
					catch (Exception)
					{
					}
				}
			}
			catch (Exception)
			{
			}

			// The preview form is created once and reused. Each call only navigates it to the new
			// file.
			if (_previewForm == null)
				_previewForm = new frmPreview();

			Panel p = new Panel();
			_previewForm.navigate2(fileName);
			// A new panel is returned on each call around the same browser control. In Windows
			// Forms, adding a control to a new parent takes it off its previous one.
			p.Controls.Add(_previewForm.getWebBrowser());

			return p;
		}

		//////////////////////////////////
		//////////////////////////////////
		/// <summary>
		/// Get the ID used for the Key for the Icon
		/// <br />Used to reduce the number of Icon that is loaded into memory at one time
		/// <br />Limits the memory used
		/// </summary>
		/// <param name="node">Node to get the Key for</param>
		/// <param name="user">User to get the Key for</param>
		/// <returns>Key for Node Icon</returns>
		public override string GetIconStoreKey(ReportDeskNode node, ReportDeskUser user)
		{
			// Nodes with the same type and subtype share a key, which matches GetIcon, where the
			// icon depends on those two values only. Example: NodeType 2 and NodeSubType 5 give
			// CATEGORY + "_.ice_2_5".
			return CATEGORY + "_.ice_" + node.NodeType + "_" + node.NodeSubType;
		}

		//////////////////////////////////
		//////////////////////////////////
		/// <summary>
		/// Gets the Icon to use for the Given Node and User
		/// </summary>
		/// <param name="node">The Node to get the Icon for.</param>
		/// <param name="user">The User to get the Icon for</param>
		/// <returns>Returns Icon</returns>
		public override Icon GetIcon(ReportDeskNode node, ReportDeskUser user)
		{
			// The sheet category in NodeType wins when it is set. A positive value that matches no
			// case falls through to the subtype switch.
			if (node.NodeType > 0)
			{
				switch ((VisionExecutiveSheetCategory)node.NodeType)
				{
					case VisionExecutiveSheetCategory.BreakoutHeader:
						// Each call builds a new icon manager from the embedded .ico resource and
						// picks its Xp32 image.
						return new CommonIconManager(this.GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Executive.Icons.Breakout Header.ico")).FindIcon(CommonIconStyle.Xp32);
					case VisionExecutiveSheetCategory.BreakoutSheet:
						return new CommonIconManager(this.GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Executive.Icons.Breakout Sheet.ico")).FindIcon(CommonIconStyle.Xp32);
					case VisionExecutiveSheetCategory.Cube:
						return new CommonIconManager(this.GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Executive.Icons.Cube.ico")).FindIcon(CommonIconStyle.Xp32);
					case VisionExecutiveSheetCategory.Drilldown:
						return new CommonIconManager(this.GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Executive.Icons.Drilldown.ico")).FindIcon(CommonIconStyle.Xp32);
					case VisionExecutiveSheetCategory.Expand:
						return new CommonIconManager(this.GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Executive.Icons.Expand.ico")).FindIcon(CommonIconStyle.Xp32);
					case VisionExecutiveSheetCategory.Filter:
						return new CommonIconManager(this.GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Executive.Icons.Filter.ico")).FindIcon(CommonIconStyle.Xp32);
					case VisionExecutiveSheetCategory.PrimarySheet:
						return new CommonIconManager(this.GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Executive.Icons.Primary Sheet.ico")).FindIcon(CommonIconStyle.Xp32);
					case VisionExecutiveSheetCategory.Transactions:
						return new CommonIconManager(this.GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Executive.Icons.Transactions.ico")).FindIcon(CommonIconStyle.Xp32);
				}
			}

			switch ((ExecSubNodeType)node.NodeSubType)
			{
				case ExecSubNodeType.WorkbookFile:
					return new CommonIconManager(this.GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Executive.Icons.Workbook Closed.ico")).FindIcon(CommonIconStyle.Xp32);

				case ExecSubNodeType.Archive:
					return new CommonIconManager(this.GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Executive.Icons.Workbook Open.ico")).FindIcon(CommonIconStyle.Xp32);

				case ExecSubNodeType.Archives:
					return new CommonIconManager(this.GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Executive.Icons.Archives.ico")).FindIcon(CommonIconStyle.Xp32);
				case ExecSubNodeType.Cube:
					return new CommonIconManager(this.GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Executive.Icons.Cube.ico")).FindIcon(CommonIconStyle.Xp32);
				case ExecSubNodeType.Document:
					return new CommonIconManager(this.GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Executive.Icons.Document.ico")).FindIcon(CommonIconStyle.Xp32);
				case ExecSubNodeType.Chart:
					return new CommonIconManager(this.GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Executive.Icons.Chart.ico")).FindIcon(CommonIconStyle.Xp32);
				case ExecSubNodeType.NamedRange:
					return new CommonIconManager(this.GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Executive.Icons.Named Range.ico")).FindIcon(CommonIconStyle.Xp32);
				case ExecSubNodeType.NamedRanges:
					return new CommonIconManager(this.GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Executive.Icons.Named Ranges.ico")).FindIcon(CommonIconStyle.Xp32);
				case ExecSubNodeType.Worksheet:
					return new CommonIconManager(this.GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Executive.Icons.Worksheet.ico")).FindIcon(CommonIconStyle.Xp32);
				case ExecSubNodeType.Sheet:
					return new CommonIconManager(this.GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Executive.Icons.Primary Sheet.ico")).FindIcon(CommonIconStyle.Xp32);
			}
			// Any subtype not listed gets the Primary Sheet icon, the same as
			// ExecSubNodeType.Sheet.
			return new CommonIconManager(this.GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Executive.Icons.Primary Sheet.ico")).FindIcon(CommonIconStyle.Xp32);
		}

		#endregion


		#region "Publishing"

		void LogPublishingEvent(string message)
		{
			// Messages go into _debugLog, one per line, only while the publishing debug mode is
			// on.
			if (ExecutiveDebugModes.Instance.LogPublishing)
				_debugLog.Append(message + "\r\n");
		}

		//////////////////////////////////
		//////////////////////////////////
		/// <summary>
		/// Publish a Node Part of this Document
		/// </summary>
		/// <param name="node">The Node to Published</param>
		/// <param name="options">The Options used to Publish</param>
		/// <param name="user">The User Doing the Publishing</param>
		/// <param name="isFromAutomation">True when the publishing is run by automation</param>
		protected override void InternalPublishNode(
			ReportDeskNode node,
			ReportDeskPublishingOptions options,
			ReportDeskUser user, bool isFromAutomation)
		{
			// The base options are cast to the executive type. Options of any other type make this
			// cast throw before anything is published.
			Agora.ReportDesk.Documents.Executive.Publishing.PublishingOptions executiveOptions = (Agora.ReportDesk.Documents.Executive.Publishing.PublishingOptions)options;
			int ii;
			ReportDeskResult result = null;
			ReportDeskNode holderNode = null;
			List<ReportDeskNode> oldNodes = null;
			bool deleteHolderNode = false;			

			try
			{
				// Progress text and the early abort check are skipped for automation runs. The
				// abort check after the archives runs in both cases.
				if (!isFromAutomation)
				{
					SetProgress("Publishing Vision Executive Workbook");

					if (Aborted)
					{
						TranslationRequest tReq = FireRequestEngineTranslation("@ABORTED");
						throw new Exception(tReq.Translated ? tReq.TranslatedValue : "Aborted");
					}
				}

				LogPublishingEvent("Getting Child Nodes of Published Node");
				// The existing children are captured before anything new is created. These are the
				// nodes removed once the new ones are moved across.
				oldNodes = ReportDeskData.GetChildNodes(node.NodeID, user, ReportDeskSecurity.SecurityModes.Read);
				LogPublishingEvent("Successfully Got Child Nodes");

				LogPublishingEvent("Found " + oldNodes.Count + " Nodes Underneath Published Node");

				// From here on, the finally block deletes the holder node, whether or not the
				// publish succeeds.
				deleteHolderNode = true;

				// PublishArchive and PublishSheet stamp this value as Link2ID on every node they
				// create, so it must be set before they run.
				_relativeMountPoint = node.NodeID;
				LogPublishingEvent("Relative Mount Point Being Stored As " + _relativeMountPoint);

				// The holder is a temporary parent (parent ID -1) under which the new tree is
				// built. The published node is not touched until every archive has succeeded.
				holderNode = new ReportDeskNode(CATEGORY, -1, 0, 0);
				ReportDeskData.AddNode(holderNode, user);

				for (ii = 0; ii < executiveOptions.Count; ii++)
				{
					// Only archives flagged PlaceHolder are published. A failed result is turned
					// into an exception here, which ends the publish and leaves the old children
					// in place.
					if (executiveOptions[ii].PlaceHolder)
					{
						result = PublishArchive(holderNode, user, executiveOptions, executiveOptions[ii]);

						if (!result.Success)
							result.PrefixError("Failed To Publish Archive '" + executiveOptions[ii].Description + "'").Throw();
					}
				}

				SetProgress(TranslateValue(new TranslationRequest("@CLEANING_GEN").AddParameter("@PUBLISHED_ITEM", true), "Cleaning Published Item"));

				if (Aborted)
				{
					TranslationRequest tReq = FireRequestEngineTranslation("@ABORTED");
					throw new Exception(tReq.Translated ? tReq.TranslatedValue : "Aborted");
				}

				// Only after every archive succeeds are the new children moved from the holder
				// onto the published node; a failed UpdateNode stops the publish before the old
				// children are deleted, and the children left under the holder go with it in finally.
				List<ReportDeskNode> pn = ReportDeskData.GetChildNodes(holderNode.NodeID, user, ReportDeskSecurity.SecurityModes.Read);

				for (int jj = 0; jj < pn.Count; jj++)
				{
					pn[jj].Move(node.NodeID);
					try
					{
						ReportDeskData.UpdateNode(pn[jj], user);
					}
					catch (Exception) { throw; }
				}

				for (int jj = 0; jj < oldNodes.Count; jj++)
				{
					// Each old child is moved to parent -2 and then deleted. Errors are swallowed
					// per node, so one failure does not stop the rest.
					oldNodes[jj].Move(-2);
					try
					{
						ReportDeskData.UpdateNode(oldNodes[jj], user);
						DeleteNode(oldNodes[jj], user);
					}
					catch (Exception) { }
				}

				if (executiveOptions.EnableDrillThrough)
				{
					ReportDeskBlob drillBlob = null;

					try
					{
						// If the existing drill blob cannot be read, a new one is created. If both
						// fail, drillBlob stays null and the profile blob is removed.
						drillBlob = GetDrillProfileBlob(node, user);
					}
					catch (Exception)
					{
						try { drillBlob = CreateDrillProfileBlob(node, user); }
						catch (Exception) { }
					}

					if (drillBlob == null)
					{
						try { RemoveDrillProfileBlob(node, user); }
						catch (Exception) { }
					}
					else
					{
						ReportDeskDrillProfileCollection profiles = null;
						XmlSerializer serializer = null;
						MemoryStream stream = null;

						try
						{
							serializer = new XmlSerializer(typeof(ReportDeskDrillProfileCollection));
							stream = new MemoryStream(drillBlob.GetBinaryData(BLOB_DATA_KEY));
							// Unreadable stored data is replaced by an empty collection, so the
							// profiles from this publish are still saved.
							profiles = (ReportDeskDrillProfileCollection)serializer.Deserialize(stream);
						}
						catch (Exception)
						{
							profiles = new ReportDeskDrillProfileCollection();
						}

						// New profiles are appended after the stored ones. Nothing here checks for
						// duplicates.
						for (int aa = 0; aa < executiveOptions.ArchiveCount; aa++)
						{
							for (int pp = 0; pp < executiveOptions[aa].DrillProfiles.Count; pp++)
								profiles.Add(executiveOptions[aa].DrillProfiles[pp].ToDrillProfile());
						}

						stream = new MemoryStream();
						serializer.Serialize(stream, profiles);
						// The profiles are serialized to XML and stored as an uncompressed buffer.
						drillBlob.SetBinaryData(ReportDeskBlob.MediaTypes.UncompressedBuffer, stream.ToArray());
						ReportDeskData.UpdateBlob(drillBlob, user);
					}
				}
				else
				{
					try { RemoveDrillProfileBlob(node, user); }
					catch (Exception) { }
				}
			}
			finally
			{
				// The finally block runs on success, on abort and on failure, so progress always
				// ends at 100 and the holder is removed.
				SetProgress(100);
				if (deleteHolderNode)
					DeleteNode(holderNode, user);

				// The temp directory is kept when the LeaveTempData debug mode is on or when no
				// directory is set.
				if (!ExecutiveDebugModes.Instance.LeaveTempData)
					if (executiveOptions.TempDirectory != "")
						try { Directory.Delete(executiveOptions.TempDirectory, true); }
						catch (Exception) { }
			}
		}



		//////////////////////////////////
		//////////////////////////////////
		/// <summary>
		/// Publish an Archive within the Given Publishing Options
		/// </summary>
		/// <param name="node">Parent to Put Published Archive Under</param>
		/// <param name="user">The User Publishing the Document</param>
		/// <param name="options">Options Used for Publishing</param>
		/// <param name="archive">Archive to Publish</param>
		/// <returns>ReportDeskResult</returns>
		private ReportDeskResult PublishArchive(
			ReportDeskNode node,
			ReportDeskUser user,
			Publishing.PublishingOptions options,
			Publishing.PublishedArchive archive)
		{
			try
			{
				ReportDeskNode newNode = null;
				ReportDeskResult result = null;

				// With a single archive, its sheets go straight under the given node. With several
				// archives, each one gets its own folder node, titled and coded from the archive.
				if (options.ArchiveCount == 1)
				{
					newNode = node;
				}
				else
				{
					newNode = new ReportDeskNode(CATEGORY, node.NodeID, (short)0, (short)ExecSubNodeType.Archives);
					newNode.Title = archive.Description;
					newNode.Code = archive.SID;
					newNode.Link2ID = _relativeMountPoint;

					ReportDeskData.AddNode(newNode, user);
				}

				// The zip path is TempDirectory + "Archive\AR_" + SID + ".zip". Example: SID "7"
				// gives TempDirectory + "Archive\AR_7.zip". This means TempDirectory must end with
				// a path separator.
				Xceed.FileSystem.DiskFile dFile = new Xceed.FileSystem.DiskFile(options.TempDirectory + "Archive\\AR_" + archive.SID + ".zip");
				Xceed.Zip.ZipArchive zFile = new Xceed.Zip.ZipArchive(dFile);
				zFile.DefaultDecryptionPassword = "I" + archive.SID + "R";

				for (int ii = 0; ii < archive.Count; ii++)
				{
					// The first sheet that fails stops the archive, and its result goes back with
					// a prefix. Exceptions are also turned into results rather than thrown.
					result = PublishSheet(newNode, user, options, archive[ii], zFile, archive);

					if (!result.Success)
						return result.PrefixError("Failed To Publish Primary Sheet '" + archive[ii].Description + "'");
				}

				return new ReportDeskResult();
			}
			catch (Exception ee)
			{
				return new ReportDeskResult(ee);
			}
		}

		//////////////////////////////////
		//////////////////////////////////
		/// <summary>
		/// Publish a Primary Sheet
		/// </summary>
		/// <param name="parent">Parent Folder</param>
		/// <param name="user">User Publishing the File</param>
		/// <param name="options">Options to Use for Publishing</param>
		/// <param name="sheet">The Primary Sheet to Publish</param>
		/// <param name="zFile">Zip File to Grab Pre-stuff from</param>
		/// <param name="archive">Archive to Publish For</param>
		/// <returns>Results?success=true:Error Message</returns>
		private ReportDeskResult PublishSheet(ReportDeskNode parent, ReportDeskUser user, Publishing.PublishingOptions options, Publishing.PublishedSheet sheet, Xceed.Zip.ZipArchive zFile, Publishing.PublishedArchive archive)
		{
			try
			{
				// A sheet that is neither a placeholder nor published is skipped with a success
				// result, along with all its child sheets.
				if (!sheet.PlaceHolder && !sheet.Published)
					return new ReportDeskResult();

				TranslationRequest translationReq = new TranslationRequest("@PUBLISH_ARCH%");
				translationReq.AddParameter(sheet.Archive.Description, false);
				translationReq.AddParameter(sheet.Description, false);
				// The percentage uses the count from before this sheet is added. Example: 3 sheets
				// done out of a TotalCount of 12 gives 25. _publishedCount is shared across the
				// whole publish.
				SetProgress(this.TranslateValue(translationReq, "Publishing Archive '" + sheet.Archive.Description + "' - '" + sheet.Description + "'"), (int)(((double)_publishedCount / (double)options.TotalCount) * 100));
				_publishedCount++;

				if (Aborted)
				{
					TranslationRequest tReq = FireRequestEngineTranslation("@ABORTED");
					// An abort inside PublishSheet becomes a failed result, which the callers
					// prefix and InternalPublishNode throws.
					return new ReportDeskResult(tReq.Translated ? tReq.TranslatedValue : "Aborted");
				}

				ReportDeskResult result = null;
				ReportDeskNode node = null;

				if (sheet.IsNamedRange)
				{
					node = new ReportDeskNode(CATEGORY, parent.NodeID, 0, (short)ExecSubNodeType.NamedRange);
					// Example: archive SID 4, sheet 9 and named range 2 give the code "4-9-2".
					// Ordinary sheets leave out the range part, giving "4-9", and store
					// SheetCategory as NodeType, which GetIcon uses to pick their icon.
					node.Code = sheet.Archive.SID + "-" + sheet.SheetID + "-" + sheet.NamedRangeID;
				}
				else
				{
					node = new ReportDeskNode(CATEGORY, parent.NodeID, (short)sheet.SheetCategory, (short)ExecSubNodeType.Sheet);
					node.Code = sheet.Archive.SID + "-" + sheet.SheetID;
				}

				node.Title = sheet.Description;				
				node.Link2ID = _relativeMountPoint;

				// When the sheet carries a valid default mask, that mask is passed for all four
				// masks of the new node.
				if (sheet.DefaultSecMaskValid)
					ReportDeskData.AddNode(node, user, sheet.DefaultSecMask, sheet.DefaultSecMask,
						sheet.DefaultSecMask, sheet.DefaultSecMask);
				else
					ReportDeskData.AddNode(node, user);
					

				// Placeholder sheets that are not published get a node but no data. Published
				// sheets get their named range or output sheets written under that node.
				if (sheet.Published)
				{
					if (sheet.IsNamedRange)
					{
						result = PublishNamedRange(node, user, options, sheet, zFile);
					}
					else
					{
						result = PublishOutputSheets(node, user, options, sheet, zFile, archive);
					}

					if (!result.Success)
						return result.PrefixError("Failed To Publish Data For '" + sheet.Description + "'");
				}
				
				// Child sheets are published depth-first under the node just created, and the
				// first failure stops the recursion.
				for (int ii = 0; ii < sheet.Count; ii++)
				{
					result = PublishSheet(node, user, options, sheet[ii], zFile, archive);

					if (!result.Success)
						return result.PrefixError("Failed To Published Child Sheet '" + sheet[ii].Description + "'");
				}

				return new ReportDeskResult();
			}
			catch (Exception ee)
			{
				return new ReportDeskResult(ee);
			}
		}

		#endregion
	}
	/////////////////////////////////////////////////////////////////////////////


}
