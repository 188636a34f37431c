/*
 * Supplies the executive-workbook answers the base document class asks for: which nodes can be
 * published, launched, saved, updated, detailed or shown on the portal, plus their file filters,
 * tree icons and portal links. Workbook-file nodes hold the workbook itself in a blob, while other
 * sub-types are embedded items whose Link2ID points back to their workbook, which is how
 * publishing and portal lookups climb from an item to its parent. Updating a workbook first reads
 * the macro drill paths out of the uploaded file's Atom database and stores them as XML in a
 * second blob, bound to the node through an attribute that GetStoredDrillPaths reads back.
 * Publishing options come from defaults on a republish, or else from a dialog, and the temp
 * directory is removed when that path fails.
 */
using System;
using System.Collections.Specialized;
using System.Windows.Forms;

using Agora.ReportDesk.Documents.Publishing;
using Agora.ReportDesk.Documents;
using Agora.ReportDesk.Documents.Executive.Debug;
using Agora.ReportDesk.Documents.Executive.Publishing;
using Agora.ReportDesk.Documents.Executive.Forms;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using System.IO;
using System.Xml.Serialization;
using System.Data.OleDb;
using Xceed.Zip;
using Xceed.FileSystem;

namespace Agora.ReportDesk.Documents.Executive
{
	public partial class ReportDeskExecutiveDocument : ReportDeskBaseDocument, ReportDeskSettingsHandler
	{
		/// <summary>
		/// Key passed whenever this file reads blob contents back (launching, saving to disk and
		/// loading stored drill paths); the blob writes here don't take it.
		/// </summary>
		private const string BlobEncryptionKey = "BLOB_SECURITY_PASSWORD_PLACEHOLDER";

		#region ReportDeskBaseDocument Overrides

		public override bool GetIsPublishable(ReportDeskNode node, ReportDeskUser user)
		{
			return true;
		}

		public override bool GetSupportsSubPublishing(ReportDeskNode node, ReportDeskUser user)
		{
			return true;
		}

		/// <summary>
		/// Only the workbook file counts as the primary item; every embedded sheet, chart or range
		/// node returns false.
		/// </summary>
		public override bool GetIsPrimaryItem(ReportDeskNode node, ReportDeskUser user)
		{
			return (node.NodeSubType == (short) ReportDeskExecutiveDocument.ExecSubNodeType.WorkbookFile);
		}

		/// <summary>
		/// Embedded items are published through their workbook: Link2ID holds the parent node's ID,
		/// which is loaded in read mode under this document's category.
		/// </summary>
		public override ReportDeskNode GetPublishableNode(ReportDeskNode node, ReportDeskUser user)
		{
			if(node.NodeSubType == (short) ReportDeskExecutiveDocument.ExecSubNodeType.WorkbookFile)
				return node;

			//return the parent node for non-exec type nodes
			return ReportDeskData.GetNode(node.Link2ID,CATEGORY,user,ReportDeskSecurity.SecurityModes.Read);
		}

		public override ReportDeskPublishingOptions GetPublishingOptions(ReportDeskDefaultSettings defaultSettings, string lastPublishBuffer, bool republish, ReportDeskNode node, ReportDeskUser user)
		{
			// On a republish the stored defaults are tried without any UI; any exception there is
			// swallowed and control falls through to the interactive path below.
			if(republish)
			{
			    try
                {
                    return GetDefaultPublishingOptions(defaultSettings, lastPublishBuffer, republish, node, user, false);
                }
                catch (Exception) { }
			}

            try
            {
                /// Present options through UI

                TranslationRequest dataLoading = new TranslationRequest("@DATA_LOADING%");
                // The parameter is attached to the translation request before it is fired, and the
                // English text below is used when no translation comes back.
                dataLoading.AddParameter("@VISION_EXEC_WK", true);

                FireRequestEngineTranslation(dataLoading);
                if (!dataLoading.Translated) dataLoading.TranslatedValue = "Loading Vision Executive Workbook";

                SetProgress(dataLoading.TranslatedValue);
                // The abort check runs after the progress message and before defaults are built or
                // the dialog opens, so an abort never shows the form.
                if (Aborted)
                {
                    TranslationRequest abortedTranslation = FireRequestEngineTranslation("@ABORTED");
                    throw new Exception(abortedTranslation.Translated ? abortedTranslation.TranslatedValue : "Aborted");
                }

                // Defaults are built in republish mode whenever earlier publish data exists: an
                // empty buffer has length 0 and gives false.
                PublishingOptions execOptions = GetDefaultPublishingOptions(defaultSettings, lastPublishBuffer, lastPublishBuffer.Length > 0, node, user, false) as PublishingOptions;

                // The form receives the same options object that is returned below, so whatever it
                // changes on that object is what the caller gets.
                frmPublishOptions form = new frmPublishOptions(execOptions, defaultSettings, node, this);
                if(form.ShowDialog() == DialogResult.Cancel)
                    throw new Exception(TranslateValue(new TranslationRequest("@PUBLISH_CANCEL"), "Publishing Cancelled"));

                return execOptions;
            }
            catch (Exception ex)
            {
                // On any failure the temp directory is removed unless the debug flag asks to keep
                // it; a failed delete is ignored so the original exception is what surfaces.
                if (!ExecutiveDebugModes.Instance.LeaveTempPublishOptionsData && Directory.Exists(this._tempDirectory))
                {
                    try
                    {
                        Directory.Delete(this._tempDirectory, true);
                    }
                    catch (Exception) { }
                }

                // Cancel, abort and load errors all leave through this rethrow, so callers see the
                // failure only as an exception.
                throw ex;
            }
		}

		public override bool GetIsDetailable(ReportDeskNode node, ReportDeskUser user)
		{
			// A NodeType above zero is read as a sheet category, the same test PopulateDetails and
			// GetPortalTreeNodeImage use before casting it.
			if(node.NodeType > (short) 0)
				return true;
			return false;
		}
		
		public override void PopulateDetails(ReportDeskNode node, DetailHolder details, ReportDeskUser user)
		{
			if(node.NodeType > (short) 0)
			{
				string category = TranslateValue(new TranslationRequest("@CATEGORY"), "Category");

				// A category not listed here adds no detail row at all, leaving only a lookup of
				// the translated "Category" label.
				switch(((VisionExecutiveSheetCategory) node.NodeType))
				{
					case VisionExecutiveSheetCategory.BreakoutHeader:
						details.AddDetail(category, TranslateValue(new TranslationRequest("@MULTIBREKOUT"),"Breakout Header"));
						break;
					case VisionExecutiveSheetCategory.BreakoutSheet:
						details.AddDetail(category, TranslateValue(new TranslationRequest("@WORKSHT_BREAKO"), "Breakout Sheet"));
						break;
					case VisionExecutiveSheetCategory.Cube:
						details.AddDetail(category, TranslateValue(new TranslationRequest("@CUBE"), "Cube"));
						break;
					case VisionExecutiveSheetCategory.Drilldown:
						details.AddDetail(category, TranslateValue(new TranslationRequest("@DRILLDOWN"), "Drilldown"));
						break;
					case VisionExecutiveSheetCategory.Expand:
						details.AddDetail(category, TranslateValue(new TranslationRequest("@WORKSHT_EXPAND"), "Expand"));
						break;
					case VisionExecutiveSheetCategory.Filter:
						details.AddDetail(category, TranslateValue(new TranslationRequest("@FILTER"), "Filter"));
						break;
					case VisionExecutiveSheetCategory.PrimarySheet:
						details.AddDetail(category, TranslateValue(new TranslationRequest("@WORKSHEET"), "Worksheet"));
						break;
					case VisionExecutiveSheetCategory.Transactions:
						details.AddDetail(category, TranslateValue(new TranslationRequest("@TRANSS"), "Transactions"));
						break;
				}
			}
		}
		
		public override bool GetIsLaunchable(ReportDeskNode node, ReportDeskUser user)
		{
			// Only workbook-file nodes own a blob with the workbook bytes, so they are the only
			// launchable sub-type.
			ExecSubNodeType subNodeType = (ExecSubNodeType) node.NodeSubType;
			
			switch(subNodeType)
			{
				case ExecSubNodeType.WorkbookFile:
					return true;
				default:
					return false;
			}
		}

		public override byte[] GetLaunchableFile(ReportDeskNode node, ReportDeskUser user)
		{
			ExecSubNodeType subNodeType = (ExecSubNodeType) node.NodeSubType;
			
			switch(subNodeType)
			{
				case ExecSubNodeType.WorkbookFile:
					// The blob is fetched with the node's own category, and its bytes are read
					// back with the shared key.
					ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID,node.Category,user);
					return blob.GetBinaryData(BlobEncryptionKey);
				default:
					throw new Exception("Node is not launchable");
			}
		}

		public override string GetUpdateableFilters(ReportDeskNode node, ReportDeskUser user)
		{
			// Updating accepts the same file types as saving, so this inherits the workbook-only
			// restriction and its exception.
			return GetSaveableFilters(node,user);
		}

		public override string GetSaveableFilters(ReportDeskNode node, ReportDeskUser user)
		{
			ExecSubNodeType subNodeType = (ExecSubNodeType) node.NodeSubType;
			
			switch(subNodeType)
			{
				case ExecSubNodeType.WorkbookFile:
					// Windows Forms file-dialog filter: the display text, then a pipe, then the
					// pattern.
					return "All Vision Executive Ice Files (*.ice)|*.ice";
				default:
					throw new Exception("This Node Does Not Support This Feature");
			}
		}

		public override void SaveFileHere(string filename, ReportDeskNode node, ReportDeskUser user)
		{
			ExecSubNodeType subNodeType = (ExecSubNodeType) node.NodeSubType;

			// Sub-types other than a workbook file fall through the switch, and nothing is written
			// and no error is raised.
			switch(subNodeType)
			{
				case ExecSubNodeType.WorkbookFile:
					ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID,node.Category,user);
					ReportDeskCommon.WriteDataToFile(blob,filename,BlobEncryptionKey);
					return;
			}
		}

		public override void UpdateWithFile(string filename, ReportDeskNode node, ReportDeskUser user)
		{
			ExecSubNodeType subNodeType = (ExecSubNodeType) node.NodeSubType;

			switch(subNodeType)
			{
				case ExecSubNodeType.WorkbookFile:
                    // Drill paths are read from the new file before the workbook blob is
                    // overwritten, so the stored paths match the incoming workbook.
                    ExtractDrillPathsFromFile(filename, node, user);
	
					ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID,node.Category,user);
					// The raw file bytes are stored as an uncompressed file and then saved back
					// with the update call.
					blob.SetBinaryData(ReportDeskBlob.MediaTypes.UncompressedFile,ReportDeskCommon.GetBinaryData(filename));
					ReportDeskData.UpdateBlob(blob,user);
                    
					return;
			}
		}

        public ExecDrillPathStorage GetStoredDrillPaths(ReportDeskNode node, ReportDeskUser user)
        {
            // Any failure (missing attribute, missing blob, unreadable XML) yields an empty
            // storage object, so this method never throws. The attribute value is held as a
            // decimal blob ID and is unboxed to decimal before narrowing to int.
            try
            {
                /// Get The Drill Paths From Blob Storage
                ReportDeskBlob temp = ReportDeskData.GetBlob((int)(decimal)ReportDeskData.GetAttribute(node, DrillPathAttributeKey, user).Value, CATEGORY, user);
                MemoryStream drillDataStream = new MemoryStream(temp.GetBinaryData(BlobEncryptionKey));
                XmlSerializer drillPathSerializer = new System.Xml.Serialization.XmlSerializer(typeof(ExecDrillPathStorage));
                return (drillPathSerializer.Deserialize(drillDataStream) as ExecDrillPathStorage);
            }
            catch (Exception)
            {
                return new ExecDrillPathStorage();
            }
        }

        private ReportDeskResult ExtractDrillPathsFromFile(string filename, ReportDeskNode node, ReportDeskUser user)
        {
            // GetTempFileName creates a zero-byte file; it is deleted straight away so File.Copy,
            // which won't overwrite, can use the same path.
            string tempFileName = Path.GetTempFileName();
            // The Atom database is extracted beside the working copy into a folder named after it,
            // so cleanup knows which folder to remove.
            string tempFolderName = tempFileName + "_data";
            OleDbConnection _atom = null;

            File.Delete(tempFileName);
            
            try
            {
                /// Make A Working Copy
                File.Copy(filename, tempFileName);
                // Unmangling works on the copy, leaving the user's file untouched; a failure
                // returns early with a prefixed error instead of throwing.
                ReportDeskResult unmangleResult = publish_UnMangleVisionWorkbook(tempFileName);
                if (!unmangleResult.Success) return unmangleResult.PrefixError("Failed To Unmangle Vision Workbook");

                /// Extract The Atom Database From The Ice File
                Xceed.Zip.Licenser.LicenseKey = "XCEED_ZIP_LICENSE_KEY_PLACEHOLDER";
                DiskFile iceFile = new DiskFile(tempFileName);
                ZipArchive archive = new ZipArchive(iceFile);
                archive.DefaultDecryptionPassword = "";

                // A workbook without the Atom database yields a failed result rather than an
                // exception.
                if (!archive.RootFolder.GetFolder("Current\\Database").GetFile("Atom.mdb").Exists)
                    return new ReportDeskResult("Cannot find Atom Database");
                // Overwrite is enabled so a leftover Atom.mdb in the folder doesn't stop the copy.
                archive.RootFolder.GetFolder("Current\\Database").GetFile("Atom.mdb").CopyTo(new DiskFile(tempFolderName + "\\Atom.mdb"), true);

                /// Read The Drill Paths From The Database
                _atom = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + tempFolderName + "\\Atom.mdb");
                // The connection is closed right after the read; the finally block closes it again
                // in case the read threw.
                _atom.Open();
                ExecDrillPathStorage Storage = GetDrillPaths(_atom);
                _atom.Close();

                /// Store The Drill Paths

                MemoryStream drillDataStream = new MemoryStream();
                XmlSerializer drillPathSerializer = new System.Xml.Serialization.XmlSerializer(typeof(ExecDrillPathStorage));
                // The storage object is serialized to XML in memory, and that buffer is what gets
                // written to the blob below.
                drillPathSerializer.Serialize(drillDataStream, Storage);

                ReportDeskBlob blob = null;

                // Three fallbacks: reuse the blob the attribute already points to; if that blob
                // can't be loaded or saved, add a new one and repoint the existing attribute; if
                // the attribute itself can't be fetched, add both a new blob and a new attribute.
                try
                {
                    ReportDeskAttribute drills = ReportDeskData.GetAttribute(node, DrillPathAttributeKey, user);
                    try
                    {
                        blob = ReportDeskData.GetBlob((int)(decimal)drills.Value, CATEGORY, user);
                        blob.SetBinaryData(ReportDeskBlob.MediaTypes.UncompressedBuffer, drillDataStream.ToArray());
                        ReportDeskData.UpdateBlob(blob, user);
                    }
                    catch (Exception)
                    {
                        //couldn't retrieve or store on the old blob id so we need to create a new one
                        blob = new ReportDeskBlob(CATEGORY, ReportDeskBlob.MediaTypes.UncompressedBuffer, drillDataStream.ToArray(), 0);
                        ReportDeskData.AddBlob(blob, user);
                        
                        //link the new blob to the drill paths attribute we already found
                        drills.SetValue ((decimal) blob.BlobID);
                        ReportDeskData.UpdateAttribute(node, drills, user); //bind the new blob id to the attribute
                    }
                }
                catch (Exception) 
                {
                    //couldn't get the drill paths attribute at all so we need to create a blob and an attribute
                    blob = new ReportDeskBlob(CATEGORY, ReportDeskBlob.MediaTypes.UncompressedBuffer, drillDataStream.ToArray(), 0);
                    ReportDeskData.AddBlob(blob, user);
                    ReportDeskData.AddAttribute(node, new ReportDeskAttribute(node, DrillPathAttributeKey, "Drill Paths For Workbook", "", blob.BlobID), user);
                }

                // An empty result signals success to the caller.
                return new ReportDeskResult();
            }
            catch (Exception ex)
            {   
                // Any exception is wrapped in a failed result instead of propagating, so callers
                // must check Success.
                return new ReportDeskResult(ex);
            }
            finally
            {
                // The connection is null only when the failure happened before it was created.
                if (_atom != null) _atom.Close();

                // With the debug flag set, the working copy and the extracted database are kept
                // for inspection.
                if (!ExecutiveDebugModes.Instance.LeaveTempData)
                {
                    /// Get rid of stuff
                    try
                    {
                        File.Delete(tempFileName);
                    }
                    catch (Exception) { }

                    if (Directory.Exists(tempFolderName))
                        Directory.Delete(tempFolderName, true);
                }
            }
        }

        /// <summary>
        /// Each row of the register table whose code is MacroCode becomes one drill path: its text
        /// is the name and its macro ID the key.
        /// </summary>
        private ExecDrillPathStorage GetDrillPaths(OleDbConnection _atom)
        {
            OleDbCommand cmd = null;
            ExecDrillPathStorage Storage = new ExecDrillPathStorage();

            try
            {
                cmd = _atom.CreateCommand();
                cmd.CommandText = "SELECT ValueText,MacroID FROM Las_00_Register WHERE Code='MacroCode'";

                OleDbDataReader reader = cmd.ExecuteReader(System.Data.CommandBehavior.Default);
                while (reader.Read())
                {
                    ExecDrillPathInfo testPath = new ExecDrillPathInfo();
                    // MacroID is formatted with exactly four decimals and no forced leading zero:
                    // 12.5 gives "12.5000", 0.5 gives ".5000".
                    testPath.MacroID = ((decimal)reader["MacroID"]).ToString("#.0000");
                    testPath.Name = (string)reader["ValueText"];
                    Storage.DrillPaths.Add(testPath);
                }

                return Storage;
            }
            catch (Exception)
            {
                // A failure is passed on to the caller, so no partial list is returned.
                throw;
            }
            finally
            {
                // Disposes the command on success and failure alike; the reader isn't closed
                // separately.
                cmd.Dispose();
            }
        }

		public override bool GetIsSaveable(ReportDeskNode node, ReportDeskUser user)
		{
			ExecSubNodeType subNodeType = (ExecSubNodeType) node.NodeSubType;
			
			switch(subNodeType)
			{
				case ExecSubNodeType.WorkbookFile:
					return true;
				default:
					return false;
			}
		}

		public override bool GetIsUpdateable(ReportDeskNode node, ReportDeskUser user)
		{
			ExecSubNodeType subNodeType = (ExecSubNodeType) node.NodeSubType;

			switch(subNodeType)
			{
				case ExecSubNodeType.WorkbookFile:
					return true;
				default:
					return false;
			}
		}

		/// <summary>
		/// A workbook appears on the portal only if it has child nodes; every other sub-type always
		/// does, and any lookup error hides the node.
		/// </summary>
		public override bool GetIsPortalDisplayable(ReportDeskNode node, ReportDeskUser user)
		{
			try
			{
				//if the item is a workbook then see if there are any visible children
				if(node.NodeSubType == (short) ExecSubNodeType.WorkbookFile)
					return ReportDeskData.NodeHasChildren(node.NodeID, user);

				return true;
			}
			catch(Exception)
			{
				return false;
			}
		}

		public override ReportDeskPortalHelperHandler GetPortalHelperHandler(ReportDeskNode node, ReportDeskUser user)
		{
			// A new helper is built on each call, carrying this document's settings.
			return new VisionExecutivePortalHelper(_settings);

		}

		public override string GetPortalNodeLink(ReportDeskNode node, ReportDeskUser user, System.Collections.Specialized.NameValueCollection queryString)
		{
			// Only the three display preferences present in the incoming query string are copied;
			// e.g. NodeID 7 with ShowHeaders=0 gives "DisplayNodeID=7&ShowHeaders=0".
			string link = "DisplayNodeID=" + node.NodeID;

			//append footers and headers display preferences
			string param = queryString.Get("ShowFooters");
			if (param != null)
				link += "&ShowFooters=" + param;

			param = queryString.Get("ShowHeaders");
			if (param != null)
				link += "&ShowHeaders=" + param;

			param = queryString.Get("AllowImages");
			if (param != null)
				link += "&AllowImages=" + param;

			return link;
		}

		public override bool GetPortalNodeLinkable(ReportDeskNode node, ReportDeskUser user)
		{
			try
			{
				// A node is linkable exactly when it is previewable; an exception from that check
				// counts as not linkable.
				return GetIsPreviewable(node, user);
			}
			catch(Exception)
			{
				return false;
			}
		}
        
        public override string GetPortalNodeTreeImage(ReportDeskNode node, bool hasChildren, bool expanded)
        {
			// An empty string is returned for any category or sub-type that no case matches.
			string src = "";

			if(node.NodeType > (short) 0)
			{
				switch(((VisionExecutiveSheetCategory) node.NodeType))
				{
					case VisionExecutiveSheetCategory.BreakoutHeader:
						src = "Images/DocumentBased/Executive/BreakoutHeader.gif";
						break;
					case VisionExecutiveSheetCategory.BreakoutSheet:
						src = "Images/DocumentBased/Executive/BreakoutSheet.gif";
						break;
					case VisionExecutiveSheetCategory.Cube:
						src = "Images/DocumentBased/Executive/Cube.gif";
						break;
					case VisionExecutiveSheetCategory.Drilldown:
						src = "Images/DocumentBased/Executive/Drilldown.gif";
						break;
					case VisionExecutiveSheetCategory.Expand:
						src = "Images/DocumentBased/Executive/Expand.gif";
						break;
					case VisionExecutiveSheetCategory.Filter:
						src = "Images/DocumentBased/Executive/Filter.gif";
						break;
					case VisionExecutiveSheetCategory.PrimarySheet:
						src = "Images/DocumentBased/Executive/PrimarySheet.gif";
						break;
					case VisionExecutiveSheetCategory.Transactions:
						src = "Images/DocumentBased/Executive/Transactions.gif";
						break;
				}
			}
			else
			{
				switch(((ExecSubNodeType) node.NodeSubType))
				{
					case ReportDeskExecutiveDocument.ExecSubNodeType.WorkbookFile:
					case ReportDeskExecutiveDocument.ExecSubNodeType.Archive:
						// Workbook and archive nodes switch between open and closed icons based on
						// the tree's expanded state.
						if(expanded)
							src = "Images/DocumentBased/Executive/WorkbookOpen.gif";
						else
							src = "Images/DocumentBased/Executive/WorkbookClosed.gif";
						break;
					case ReportDeskExecutiveDocument.ExecSubNodeType.Archives:
						src = "Images/DocumentBased/Executive/Archives.gif";
						break;
					case ReportDeskExecutiveDocument.ExecSubNodeType.Cube:
						src = "Images/DocumentBased/Executive/Cube.gif";
						break;
					case ReportDeskExecutiveDocument.ExecSubNodeType.Document:
						src = "Images/DocumentBased/Executive/Document.gif";
						break;
					case ReportDeskExecutiveDocument.ExecSubNodeType.Chart:
						src = "Images/DocumentBased/Executive/Chart.gif";
						break;
					case ReportDeskExecutiveDocument.ExecSubNodeType.NamedRange:
						src = "Images/DocumentBased/Executive/NamedRange.gif";
						break;
					case ReportDeskExecutiveDocument.ExecSubNodeType.NamedRanges:
						src = "Images/DocumentBased/Executive/NamedRanges.gif";
						break;
					case ReportDeskExecutiveDocument.ExecSubNodeType.Worksheet:
						src = "Images/DocumentBased/Executive/Worksheet.gif";
						break;
					// Sheet nodes reuse the primary-sheet image.
					case ReportDeskExecutiveDocument.ExecSubNodeType.Sheet:
						src = "Images/DocumentBased/Executive/PrimarySheet.gif";
						break;
				}
			}

            return src;
        }
      
		#endregion

		#region Openning Of Workbooks

		/// <summary>
		/// Query-string keys carry the index as a suffix, so several tree nodes can travel in one
		/// request, e.g. TreeRMP0 and TreeRMP1.
		/// </summary>
		public override ReportDeskNode GetPortalTreeNode(NameValueCollection queryString, ReportDeskUser user, int index)
		{
			string p;
			int reqNodeID = 0;
			ExecSubNodeType nodeType = ExecSubNodeType.Archive;
			string nodeCode = "";

			//get the tree relative mount point for the node
			p = queryString.Get("TreeRMP" + index);
			if(p == null) throw new Exception("No Tree Relative Mount Point");
			// A value that is present but not numeric makes int.Parse throw, just as a missing key
			// throws above.
			reqNodeID = int.Parse(p);

			//get the node code
			p = queryString.Get("TreeCode" + index);
			if(p == null) throw new Exception("No Tree Code");
			nodeCode = p;

			//get the tree sub node type
			p = queryString.Get("TreeExecNodeType" + index);
			if(p == null) throw new Exception("No Tree Node Sub Type");
			// A workbook is fetched directly by the mount-point ID. Any other sub-type is located
			// by matching its code, its sub-type and a Link2ID equal to that ID; the code is
			// embedded as an N'…' literal with quotes doubled, so a'b becomes N'a''b'.
			nodeType = (ExecSubNodeType) short.Parse(p);


			//if this is a workbook then the RMP points to the node
			if(nodeType == ExecSubNodeType.WorkbookFile)
				return ReportDeskData.GetNode(reqNodeID, CATEGORY, user, ReportDeskSecurity.SecurityModes.Read);

            //if its an embedded item we look for it by finding the node withe the link2id = nodeRMD and th ecode and sub tyoe as specified
            return ReportDeskData.FindNode(this.Category,
                                           new string[]{"Code","NodeSubType","Link2ID"},
										   new string[] {"=", "=", "="},
                                           new string[] {"N'"+nodeCode.Replace("'", "''")+"'", ""+((int) nodeType) ,""+reqNodeID},
                                           user,
                                           ReportDeskSecurity.SecurityModes.Read);
		}

		#endregion
	}
}
