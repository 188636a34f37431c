/*
 * Stores Word and RTF files as report nodes and turns them into HTML pages for preview and the
 * portal. Adding, saving, updating and launching work directly on the stored file blob. Publishing
 * loads that blob into a hidden text control and saves it as HTML. The HTML and each extracted
 * image become a child node with its own blobs; image paths are recorded as "Word Image i"
 * attributes, and the image count is kept in the node's Other field. Preview and portal rendering
 * reverse this by writing the image blobs back to disk and rewriting the placeholder in the HTML.
 * A previous publish is either archived under an Archives folder or removed.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Drawing;
using System.Reflection;

using Agora.Common.Base;
using Agora.Common.Alert;
using Agora.Common.Alert.Tasks;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents.Publishing;
using Agora.ReportDesk.Documents.Alert;
using Agora.ReportDesk.Documents.Word.Forms;
using Agora.ReportDesk.Documents.Word.Publishing;
using static Agora.ReportDesk.Common.ReportDeskSecurity;

namespace Agora.ReportDesk.Documents.Word
{
	/// <summary>
	/// Handler for category 100600. Source documents are WordDocument or RichTextDocument. Their
	/// current HTML publish is ArchivedWordDocument or ArchivedRichTextDocument. Older publishes
	/// moved into the Archives folder become PublishedWordDocument or PublishedRichTextDocument.
	/// </summary>
	public class WordDocumentHandler : ReportDeskBaseDocument
	{
		#region Constants
		public const int CATEGORY = 100600;
		#endregion
		/// <summary>
		/// Pipe-separated list of extensions handed to the base class with the category.
		/// </summary>
		private const string FILE_EXTENSIONS = ".doc|.rtf";
		/// <summary>
		/// Passed unchanged to every blob read and every blob-to-file write in this handler.
		/// </summary>
		private const string BLOB_TOKEN = "BLOB_SECURITY_PASSWORD_PLACEHOLDER";

		#region Icon Constants
		private enum WordIcons
		{
			Word =0,
			RTF,
			Archive,
		}
		private const string Icon_Word = "Word Icon";
		private const string Icon_RTF = "RTF Icon";
		private const string Icon_Archive = "Archive Icon";
		#endregion
		#region Preview Stuff
		/// <summary>
		/// Static, so one preview form and panel are shared by all instances of this handler and
		/// reused for every preview.
		/// </summary>
		private static frmPreview _previewForm = null;
		private static Panel _previewPanel = null;
		#endregion
		public WordDocumentHandler() : base(CATEGORY, FILE_EXTENSIONS) { }
		#region ReportDeskBaseDocument overrides

		#region Icons
		public override string DocumentHandlerDeveloper { get { return "Example Software"; } }
		public override Version DocumentVersion { get { return new Version(1, 0, 1); } }
		public override string DocumentHandlerShortDescription { get { return "Word";   } }
		public override string DocumentHandlerLongDescription { get { return "Microsoft Word Document Handler";   } }
		/// <summary>
		/// Built from the fixed extension list and the node type, so all nodes of one type share
		/// one cached icon; for example, type 3 gives ".doc|.rtf_3".
		/// </summary>
		public override string GetIconStoreKey(Agora.ReportDesk.Common.ReportDeskNode node, ReportDeskUser user) { return ".doc|.rtf_" + node.NodeType; }
		/// <summary>
		/// Each call opens the embedded .ico resource again and picks its 16-pixel XP-style image.
		/// Source, archived and published variants share the Word or RTF icon, the folder type has
		/// its own, and any other type throws.
		/// </summary>
		public override Icon GetIcon(ReportDeskNode node, ReportDeskUser user)
		{
			switch ((WordNodeTypes) node.NodeType)
			{
			case WordNodeTypes.WordDocument:
			case WordNodeTypes.ArchivedWordDocument:
			case WordNodeTypes.PublishedWordDocument:
				return (new CommonIconManager(base.GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Word.Icons.Word.ico")).FindIcon(CommonIconStyle.Xp16)); 
			case WordNodeTypes.RichTextDocument:
			case WordNodeTypes.ArchivedRichTextDocument:
			case WordNodeTypes.PublishedRichTextDocument:
				return (new CommonIconManager(base.GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Word.Icons.RTF.ico")).FindIcon(CommonIconStyle.Xp16)); 
			case WordNodeTypes.Archives:
				return (new CommonIconManager(base.GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Word.Icons.Archives.ico")).FindIcon(CommonIconStyle.Xp16)); 
			default:
				throw new Exception("Unknown Word Node Type - Cannot get dynamic icon");
			}
		}
		#endregion

		#region Standard Documents
		/// <summary>
		/// Any extension other than ".doc", compared case-insensitively, is stored as rich text.
		/// For example, "Report.DOC" becomes a WordDocument, while "notes.rtf" or "a.txt" become
		/// RichTextDocument. The file goes into an uncompressed blob, and the node is then updated
		/// with its title.
		/// </summary>
		public override ReportDeskNode AddFile(string filename, int parentNodeID, ReportDeskUser user)
		{
			short nodeType = 0;
			if (Path.GetExtension(filename).ToLower()==".doc")
			{
				nodeType = (short)WordNodeTypes.WordDocument;
			}
			else
			{
				nodeType = (short)WordNodeTypes.RichTextDocument;
			}
			ReportDeskNode node = ReportDeskData.AddFile(CATEGORY, parentNodeID, nodeType, (short) DocumentCommonNodeTypes.Standard, filename, ReportDeskBlob.MediaTypes.UncompressedFile, user);
			node.Title = Path.GetFileName(filename);
			// The code is the file name run through HTMLProtect, while the title keeps the raw
			// file name.
			node.Code = HTMLProtect(node.Title);
			ReportDeskData.UpdateNode(node, user);
			return node;
		}
		#endregion

		#region Saving
		/// <summary>
		/// Only source documents can be saved out. The HTML-derived types and the Archives folder
		/// return false, as does any exception.
		/// </summary>
		public override bool GetIsSaveable(ReportDeskNode node, ReportDeskUser user) 
		{
			try
			{
				switch((WordNodeTypes) node.NodeType)
				{
					case WordNodeTypes.WordDocument:
					case WordNodeTypes.RichTextDocument:
					return true;
				}
				return false;
			}
			catch (Exception) {return false;}
		}
		/// <summary>
		/// Returns a dialog filter of the form "label (*.rtf)|*.rtf" with a translated label. Only
		/// the two types accepted by GetIsSaveable get a filter; any other type throws.
		/// </summary>
		public override string GetSaveableFilters(ReportDeskNode node, ReportDeskUser user)
		{
			string filters = "";
			switch((WordNodeTypes) node.NodeType)
			{
				case WordNodeTypes.RichTextDocument:
					filters = this.TranslateValue(new TranslationRequest("@TEXT_RICH_FMT"), "Rich Text Format") + " (*.rtf)|*.rtf";
					break;
				case WordNodeTypes.WordDocument:
					filters = this.TranslateValue(new TranslationRequest("@WORD_DOC"), "Word Document") + " (*.doc)|*.doc";
					break;
			   default:
					throw new Exception("Saving Is Not Support For This Node Type");
			}
			return filters;
		}
		/// <summary>
		/// Writes the node's stored bytes to the chosen path unchanged.
		/// </summary>
		public override void SaveFileHere(string filename, ReportDeskNode node, ReportDeskUser user)
		{
			// Get Binary Into A File
				ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, CATEGORY, user);
				ReportDeskCommon.WriteDataToFile(blob, filename, BLOB_TOKEN);
		}
		#endregion

		#region Updating
		/// <summary>
		/// Updating follows the same rules as saving, so only source documents qualify and they
		/// share the same filters.
		/// </summary>
		public override bool GetIsUpdateable(ReportDeskNode node, ReportDeskUser user)
		{
			return GetIsSaveable(node, user);
		}
		public override string GetUpdateableFilters(ReportDeskNode node, ReportDeskUser user)
		{
			return GetSaveableFilters(node, user);
		}
		/// <summary>
		/// Replaces the contents of the existing blob in place, stored uncompressed. The node and
		/// its blob ID stay the same, and earlier publishes are not touched.
		/// </summary>
		public override void UpdateWithFile(string filename, ReportDeskNode node, ReportDeskUser user)
		{
			ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, CATEGORY, user);
			blob.SetBinaryData(ReportDeskBlob.MediaTypes.UncompressedFile, ReportDeskCommon.GetBinaryData(filename));
			ReportDeskData.UpdateBlob(blob, user);
		}
		/// <summary>
		/// Removes the image blobs that Publish_PublishNode attached. Other holds the image count,
		/// and each "Word Image i" attribute value holds a blob ID read as a decimal and then cast
		/// to int. A failure on one image is ignored so the remaining images are still tried.
		/// cancel is never set.
		/// </summary>
		public override void CleanUpExtraObjects(ReportDeskNode node, ReportDeskUser user, ref bool cancel)
		{
			try
			{
				if (node.Other > 0)
				{
					for (int i = 0; i < node.Other; i ++)
					{
						try { ReportDeskData.RemoveBlob((int)(decimal)ReportDeskData.GetAttribute(node, "Word Image " + i, user).Value,user); }                        
						catch (Exception) { }
					}
				}
			}
			catch (Exception) { }
		}
		#endregion

		#region Launching
		/// <summary>
		/// Only source documents launch, since they hold real .doc or .rtf bytes rather than HTML.
		/// </summary>
		public override bool GetIsLaunchable(ReportDeskNode node, ReportDeskUser user) 
		{
			try
			{
				switch((WordNodeTypes) node.NodeType)
				{
					case WordNodeTypes.WordDocument:
					case WordNodeTypes.RichTextDocument:
						return true;
				}
				return false;
			}
			catch (Exception) {return false;}
		}
		/// <summary>
		/// Returns the raw stored file bytes for the caller to open.
		/// </summary>
		public override byte[] GetLaunchableFile(ReportDeskNode node, ReportDeskUser user)
		{
			ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, CATEGORY, user);
			return blob.GetBinaryData(BLOB_TOKEN); 
		}
		#endregion

		#region Previewing
		/// <summary>
		/// Only HTML-derived nodes (current or archived publishes) can be previewed; source
		/// documents cannot.
		/// </summary>
		public override bool GetIsPreviewable(ReportDeskNode node, ReportDeskUser user)
		{
			try
			{
				switch((WordNodeTypes) node.NodeType)
				{
					case WordNodeTypes.ArchivedWordDocument:
					case WordNodeTypes.ArchivedRichTextDocument:
					case WordNodeTypes.PublishedWordDocument:
					case WordNodeTypes.PublishedRichTextDocument:
						return true;
				}
				return false;
			}
			catch (Exception) {return false;}
		}
		/// <summary>
		/// Builds a UTF-8 HTML page from the stored publish, writes it to a temp file, and restores
		/// its images under the temp WordPreview folder. It then points the shared browser at the
		/// page and returns the shared panel.
		/// </summary>
		public override Panel GetPreview(ReportDeskNode node, ReportDeskUser user, IWin32Window parent)
		{
			// Clears the images left by the previous preview; if the delete fails, the old files
			// stay and are overwritten where names match.
			if (Directory.Exists(Environment.GetEnvironmentVariable("TEMP") + "\\WordPreview"))
			{
				try { Directory.Delete(Environment.GetEnvironmentVariable("TEMP") + "\\WordPreview",true); }
				catch (Exception) { }
			}
			ReportDeskBlob blob = null;
			HtmlHelper html = new HtmlHelper();
			html.addMetaData("http-equiv=\"Content-Type\" content=\"text/html; charset=UTF-8\"");
			
			try
			{
				blob = ReportDeskData.GetBlob(node.BlobID, node.Category, user);
				// If the blob cannot be read, the page still renders with only the meta tag.
				html.add(Encoding.UTF8.GetString(blob.GetBinaryData(BLOB_TOKEN)));
			}
			catch (Exception) { }
			
			string str = html.ToString();
			// Blanking the placeholder leaves image references such as "12345_Images/pic.png"
			// relative to the page's folder.
			str = str.Replace("[AUTOGENPATH]", "");

			string filename = ReportDeskCommon.WriteDataToTempFile(str, ".htm", "WordPreview");
			//create the images
			if (node.Other > 0)
			{
				ReportDeskAttribute attrib = null;
				for (int i = 0; i < node.Other; i ++)
				{
					try 
					{
						attrib = (ReportDeskData.GetAttribute(node, "Word Image " + i, user));
						blob = ReportDeskData.GetBlob((int)(decimal)attrib.Value, CATEGORY, user);
						// The attribute's Other field holds the relative path, such as
						// "12345_Images\pic.png", so the file lands where the blanked reference
						// points. Failures on one image are skipped.
						ReportDeskCommon.WriteDataToFile(blob, ReportDeskCommon.ToLongPathName(Path.GetTempPath()) + "\\WordPreview\\" + attrib.Other, BLOB_TOKEN);
					}                
					catch (Exception) { }
				}
			}
			// Created on the first preview only; later calls just navigate the existing browser.
			if (_previewForm == null)
			{
				_previewForm = new frmPreview();
				_previewPanel = new Panel();
				_previewPanel.Controls.Add(_previewForm.getWebBrowser());
			}
			_previewForm.navigate2(filename);
			return _previewPanel;
		}
		#endregion

		#region Publishing
        /// <summary>
        /// A source document counts as published once it has any child node, whether that is a
        /// publish or the Archives folder.
        /// </summary>
        public override bool GetIsPublished(ReportDeskNode node, ReportDeskUser user)
        {
            return ReportDeskData.NodeHasChildren(node.NodeID, user);
        }

		public override bool GetIsPublishable(ReportDeskNode node, ReportDeskUser user)
		{
			return true;
		}
		public override bool GetSupportsSubPublishing(ReportDeskNode node, ReportDeskUser user)
		{
			return true;
		}
		/// <summary>
		/// Only source documents are primary items; derived nodes point back to them.
		/// </summary>
		public override bool GetIsPrimaryItem(ReportDeskNode node, ReportDeskUser user)
		{
			return (node.NodeType == (int) WordNodeTypes.WordDocument || node.NodeType == (int) WordNodeTypes.RichTextDocument);
		}
		/// <summary>
		/// Derived nodes carry their source's node ID in Link2ID, which Publish_PublishNode sets,
		/// so publishing any of them republishes the source. A zero Link2ID throws.
		/// </summary>
		public override ReportDeskNode GetPublishableNode(ReportDeskNode node, ReportDeskUser user)
		{
			switch((WordNodeTypes) node.NodeType)
			{
				case WordNodeTypes.WordDocument:
				case WordNodeTypes.RichTextDocument:
					return node;
				default:
					if (node.Link2ID == 0)
					{
						throw new Exception("No information about parent node");
					}
					return (ReportDeskData.GetNode(node.Link2ID, CATEGORY, user, SecurityModes.Read));
			}
		}
		
		/// <summary>
		/// Used without prompting. On republish, options are rebuilt from the last publish buffer
		/// with a fresh archive name of the timestamp (colons removed), " - " and the title. If
		/// rebuilding fails, for example on a bad buffer, it falls back to fresh defaults.
		/// </summary>
		public override ReportDeskPublishingOptions GetDefaultPublishingOptions(ReportDeskDefaultSettings defaultSettings, string lastPublishBuffer, bool republish, ReportDeskNode node,  ReportDeskUser user, bool isFromAutomation)
		{
			try
			{
				if (republish)
				{
					PublishingOptions options = PublishingOptions.FromBuffer(lastPublishBuffer, defaultSettings);
					options.ArchiveName = ReportDeskCommon.MakeDatabaseSafe(ReportDeskDBHints.Unknown, DateTime.Now).Replace(":","") + " - " + node.Title;
					return options;
				}
			}
			catch (Exception) {}
			PublishingOptions publishingOptions = new PublishingOptions(defaultSettings);
			// With an earlier publish present, the existing one is archived automatically under
			// "Auto Archive " plus the timestamp, with colons kept.
			if (ReportDeskData.NodeHasChildren(node.NodeID))
			{
				publishingOptions.ArchiveData = true;
				publishingOptions.ArchiveName = "Auto Archive " + ReportDeskCommon.MakeDatabaseSafe(ReportDeskDBHints.Unknown, DateTime.Now);
			}
			return publishingOptions;
		}
		/// <summary>
		/// Interactive version of GetDefaultPublishingOptions. The republish path is identical;
		/// otherwise the user is asked what to do with existing children.
		/// </summary>
		public override ReportDeskPublishingOptions GetPublishingOptions(ReportDeskDefaultSettings defaultSettings, string lastPublishBuffer, bool republish, ReportDeskNode node,  ReportDeskUser user)
		{
			try
			{
				if (republish)
				{
					PublishingOptions options = PublishingOptions.FromBuffer(lastPublishBuffer, defaultSettings);
					options.ArchiveName = ReportDeskCommon.MakeDatabaseSafe(ReportDeskDBHints.Unknown, DateTime.Now).Replace(":","") + " - " + node.Title;
					return options;
				}
			}
			catch (Exception) {}
			
			PublishingOptions publishingOptions = new PublishingOptions(defaultSettings);
			if (ReportDeskData.NodeHasChildren(node.NodeID, user))
			{
				// Cancel aborts by throwing, Yes asks for an archive name and turns archiving on,
				// and No leaves ArchiveData off so the old publish is removed later.
				DialogResult result = MessageBox.Show(this.TranslateValue(new TranslationRequest("@ARCHIVE_EXISTD"), "Archive Existing Data?"), ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
				if (result == DialogResult.Cancel)
				{
					throw new Exception(this.TranslateValue(new TranslationRequest("@PUBLISH_CANCEL"), "Publishing Cancelled"));
				}
				if (result == DialogResult.Yes)
				{
					// The suggested name is timestamp plus title; any exception from the input box
					// is treated as the user cancelling.
					try { publishingOptions.ArchiveName = InputBox.Show(ReportDeskCommon.ReportDeskTitle, this.TranslateValue(new TranslationRequest("@ARCHIVE_NAME"), "Archive Name"), ReportDeskCommon.MakeDatabaseSafe(ReportDeskDBHints.Unknown, DateTime.Now).Replace(":","") + " - " + node.Title, false, this.TranslateValue(new TranslationRequest("@OK&"), "OK&"), this.TranslateValue(new TranslationRequest("@CANCEL&"), "Cancel&"), null); }
					catch  (Exception) 
					{ 
						throw new Exception(this.TranslateValue(new TranslationRequest("@PUBLISH_CANCEL"), "Publishing Cancelled"));
					}
					publishingOptions.ArchiveData = true;
				}

			}
			return publishingOptions;
		}
		/// <summary>
		/// Publishes the source node to HTML, places the new publish under the source, and then
		/// archives or removes the previous publish according to the options.
		/// </summary>
		protected override void InternalPublishNode(ReportDeskNode node, ReportDeskPublishingOptions options, ReportDeskUser user, bool isFromAutomation)
		{
			PublishingOptions wordOptions = options as PublishingOptions;
			ReportDeskResult result = null;
			ReportDeskNode newNode = null ;
			int newArchiveID = 0;
			List<ReportDeskNode> children = ReportDeskData.GetChildNodes(node.NodeID, user, SecurityModes.Read);
			// The scan runs before publishing so that newNode is the previous publish, not the one
			// about to be created. If several archived children exist, the last one wins. An
			// existing Archives folder is remembered for reuse.
			for (int i = 0; i < children.Count; i ++)
			{
				if ((children[i].NodeType == (int) WordNodeTypes.ArchivedRichTextDocument) || (children[i].NodeType == (int) WordNodeTypes.ArchivedWordDocument) )
				{
					newNode = children[i];
				}
				else if (children[i].NodeType == (int) WordNodeTypes.Archives)
				{
					newArchiveID = children[i].NodeID;
				}
			}
			children.Clear();
			// A failed publish throws with a prefixed error, leaving the previous publish and
			// archives untouched.
			result = Publish_PublishNode(node, wordOptions, user);
			if (!result.Success)
			{
				result.PrefixError("Failed To Published Actual Node").Throw();
			}
		    // The new node is created with parent -1 in Publish_PublishNode and only attached
		    // under the source here.
		    ReportDeskNode publishedNode =	(result.ExtraObject as ReportDeskNode);
			publishedNode.Move(node.NodeID);
			ReportDeskData.UpdateNode(publishedNode, user);
			// When archiving, the previous publish is retyped to Published* and moved under
			// Archives under the chosen archive name. Otherwise it is removed, if there is one.
			if ( wordOptions.ArchiveData )
			{
				// The Archives folder is created under the source on first use and then reused.
				if (newArchiveID == 0)
				{
					ReportDeskNode rdNode = new ReportDeskNode(CATEGORY, node.NodeID, (short) WordNodeTypes.Archives, (short) DocumentCommonNodeTypes.Standard);
					rdNode.Title = this.TranslateValue(new TranslationRequest("@ARCHIVES"), "Archives");
					ReportDeskData.AddNode(rdNode, user);
					newArchiveID = rdNode.NodeID;
				}
				
				// Retyping from Archived* to Published* keeps the RTF/Word distinction. The
				// retyped node keeps its Link2ID and image attributes, so it still renders and
				// links back to the source.
				short newNodeType = 0;
				if (newNode.NodeType == (int) WordNodeTypes.ArchivedRichTextDocument)
				{
					newNodeType = (short) WordNodeTypes.PublishedRichTextDocument;
				}
				else
				{
					newNodeType = (short) WordNodeTypes.PublishedWordDocument;
				}
				newNode.NodeType = newNodeType;
				newNode.Title = wordOptions.ArchiveName;
				newNode.Move(newArchiveID);
				ReportDeskData.UpdateNode(newNode, user);
			}
			else if (newNode != null)
			{
				// Without archiving, the previous publish is deleted so only the new one remains.
				ReportDeskData.RemoveNode(newNode, user);
			}
		}
		/// <summary>
		/// Converts the stored document to HTML and stores it as a new ArchivedWordDocument or
		/// ArchivedRichTextDocument node with its images. Returns the node inside a successful
		/// result; any exception is returned as a failed result instead of thrown.
		/// </summary>
		private ReportDeskResult Publish_PublishNode(ReportDeskNode node, PublishingOptions options, ReportDeskUser user)
		{
			ReportDeskBlob blob = null;
			
			try
			{
				blob = ReportDeskData.GetBlob(node.BlobID, CATEGORY, user);
				// The text control needs a shown form, so the form is placed off-screen and kept
				// out of the taskbar.
				frmTxtControl tempForm = new frmTxtControl();
				tempForm.Location = new Point(-1000, -1000);
				tempForm.StartPosition = FormStartPosition.Manual;
				tempForm.ShowInTaskbar = false;
				tempForm.Show();
				TXTextControl.TextControl txControl = tempForm.GetTextControl;
				// Word blobs are loaded as a binary MSWord stream.
				if (node.NodeType == (int) WordNodeTypes.WordDocument)
				{
					txControl.Load(blob.GetBinaryData(BLOB_TOKEN), TXTextControl.BinaryStreamType.MSWord);
				}
				else
				{
					// RTF blobs hold the file's bytes as added: 7-bit text, read in the system's
					// code page; Word blobs are loaded as a binary stream.
					txControl.Load(Encoding.Default.GetString(blob.GetBinaryData(BLOB_TOKEN)), TXTextControl.StringStreamType.RichTextFormat);
				}
				// A unique ID forms the temp file stem, which keeps the saved HTML and its image
				// folder apart from other publishes.
				string appendFile = "" + ReportDeskCommon.UniqueID();

				string emToken = ReportDeskCommon.ToLongPathName(Path.GetTempPath()) + appendFile;

				TXTextControl.SaveSettings textControlSaveSettings = new TXTextControl.SaveSettings();
				textControlSaveSettings.DocumentBasePath = ReportDeskCommon.ToLongPathName(Path.GetTempPath());
				textControlSaveSettings.CssSaveMode = TXTextControl.CssSaveMode.ExternalUnformatted;
				// Saves as HTML with external unformatted CSS, based in the temp folder. The code
				// then looks for extracted images in a folder named by the same stem plus
				// "_Images".
				txControl.Save((emToken + ".htm"), TXTextControl.StreamType.HTMLFormat, textControlSaveSettings);
				txControl = null;
				tempForm.Close();
				tempForm.Dispose();
				// The saved file is read as ASCII and later re-stored as UTF-8 bytes.
				string str = Encoding.ASCII.GetString(ReportDeskCommon.GetBinaryData(textControlSaveSettings.SavedFile));
				// Wraps the whole base tag in an HTML comment so image paths resolve against
				// wherever the page is rendered. If no base tag exists, IndexOf gives -1, Insert
				// throws, and the publish returns a failed result.
				int start = str.IndexOf("<base href=\"");
				str = str.Insert(start, "<!--");
				str = str.Insert(str.IndexOf("\">", start + 1) + 2, "-->");
				// With stem 12345, a reference like "12345_Images/pic.png" becomes
				// "[AUTOGENPATH]12345_Images/pic.png". Preview and portal replace that marker with
				// their own folder prefix.
				str = str.Replace(appendFile + "_Images/", "[AUTOGENPATH]" + appendFile + "_Images/" );
				blob = new ReportDeskBlob(CATEGORY, ReportDeskBlob.MediaTypes.UncompressedBuffer, Encoding.UTF8.GetBytes(str), 0);
				File.Delete(textControlSaveSettings.SavedFile);

				// The source type picks the matching HTML-derived type.
				short NodeType = 0;
				if (node.NodeType == (int) WordNodeTypes.WordDocument )
				{
					NodeType = (short)WordNodeTypes.ArchivedWordDocument;
				} 
				else
				{
					NodeType = (short)WordNodeTypes.ArchivedRichTextDocument;
				}
				// Link2ID records the source so GetPublishableNode and portal lookups by NodeType
				// and Link2ID can find it again.
				ReportDeskNode publishedNode = new ReportDeskNode(CATEGORY, -1, NodeType, (short) DocumentCommonNodeTypes.Standard);
				publishedNode.Title = node.Title;
				publishedNode.Code = node.Code;
				publishedNode.Link2ID = node.NodeID;
				ReportDeskData.AddNodeAndBlob(publishedNode, blob, user);
				// Only .png files are collected, each stored as its own blob.
				if (Directory.Exists(emToken + "_Images"))
				{
					string[] files = Directory.GetFiles(emToken + "_Images", "*.png");
					ReportDeskAttribute attrib = null;
					for (int i = 0; i < files.Length; i ++)
					{
						try
						{
							try 
							{
								blob = new ReportDeskBlob(CATEGORY,ReportDeskBlob.MediaTypes.UncompressedBuffer, ReportDeskCommon.GetBinaryData(files[i]),0);
								ReportDeskData.AddBlob(blob, user);
								// Attribute i holds the image blob ID as its value and the
								// relative path "stem_Images\file.png" in Other. These are the
								// keys that preview, portal and cleanup read back.
								attrib = new ReportDeskAttribute(publishedNode, "Word Image " + i, "Word Image", appendFile + "_Images\\" + Path.GetFileName(files[i]), blob.BlobID);
								ReportDeskData.AddAttribute(publishedNode, attrib, user);
							}          
							catch (Exception) { }
							// The count is set to the number of files found, not the number
							// stored, and is saved after each image.
							publishedNode.Other = files.Length ;
							ReportDeskData.UpdateNode(publishedNode, user);
						}          
						catch (Exception) { }
					}
					// The temp image folder is removed once all images are in blobs.
					Directory.Delete(emToken + "_Images", true);
				}
				return new ReportDeskResult(publishedNode);
			}
			catch(Exception e)
			{
				// Errors become a failed result for InternalPublishNode to report.
				return new ReportDeskResult(e);
			}
		}
		#endregion

		#region Portal Specific
		/// <summary>
		/// Source documents appear in the portal only once they have children; every other type
		/// always appears.
		/// </summary>
		public override bool GetIsPortalDisplayable(ReportDeskNode node, ReportDeskUser user)
		{
			switch((WordNodeTypes) node.NodeType)
			{
				case WordNodeTypes.WordDocument:
				case WordNodeTypes.RichTextDocument:
					return ReportDeskData.NodeHasChildren(node.NodeID, user);
			}
			return true;
		}
		public override ReportDeskPortalHelperHandler GetPortalHelperHandler(ReportDeskNode node, ReportDeskUser user)
		{
			return new WordPortalHelper();
		}
		/// <summary>
		/// Finds the node either by NodeID or, when NodeID is absent, by the Type and RMP values
		/// matched against NodeType and Link2ID. For HTML-derived nodes, returns the stored HTML,
		/// wrapped in a full page if returnBaseHTML is set, and writes its images under imagePath.
		/// </summary>
		public override string GetPortalHtml(NameValueCollection queryString, string imagePath, string sessionID, ReportDeskUser user, int pageAcross, int pageDown, bool returnBaseHTML)
		{
			string nodeType = queryString["Type"];
			string nodeLink = queryString["RMP"];
			string nodeID = queryString["NodeID"];
			ReportDeskNode node;
			if (nodeID == null)
			{
				node = ReportDeskData.FindNode(CATEGORY, new string[] {"NodeType", "Link2ID"}, new string[] {"=", "="}, new string[] {nodeType, nodeLink}, user, SecurityModes.Read);
			}
			else
			{
				// A non-numeric NodeID makes int.Parse throw.
				node = ReportDeskData.GetNode(int.Parse(nodeID), CATEGORY, user, SecurityModes.Read);
			}
			WordNodeTypes wNodeType =(WordNodeTypes) node.NodeType;
			switch (wNodeType)
			{
				case WordNodeTypes.ArchivedWordDocument:
				case WordNodeTypes.ArchivedRichTextDocument:
				case WordNodeTypes.PublishedWordDocument:
				case WordNodeTypes.PublishedRichTextDocument:
					ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, CATEGORY, user);
					HtmlHelper html = new HtmlHelper();
					if (returnBaseHTML)
					{
						html.startPage();
						html.startHead();
						html.addMetaData("http-equiv=\"Content-Type\" content=\"text/html; charset=UTF-8\"");
						html.endHead();
						html.startBody(0,0,0,0);
					}
					html.add(Encoding.UTF8.GetString(blob.GetBinaryData(BLOB_TOKEN)));
					if (returnBaseHTML)
					{
						html.endBody();
						html.endPage();
					}


					string str = html.ToString();
					// For a session "s1", "[AUTOGENPATH]12345_Images/pic.png" becomes
					// "Images/SessionBased/s1/12345_Images/pic.png". This assumes imagePath is the
					// disk folder behind that URL.
					str = str.Replace("[AUTOGENPATH]", "Images/SessionBased/" + sessionID + "/");

					if (node.Other > 0)
					{
						ReportDeskAttribute attrib = null;
						for (int i = 0; i < node.Other; i ++)
						{
							try 
							{
								attrib = (ReportDeskData.GetAttribute(node, "Word Image " + i, user));
								blob = ReportDeskData.GetBlob((int)(decimal)attrib.Value, CATEGORY, user);
								// Each image goes to imagePath plus its stored relative path;
								// failures on one image are skipped.
								ReportDeskCommon.WriteDataToFile(blob, imagePath + attrib.Other , BLOB_TOKEN);
							}                
							catch (Exception) { }
						}
					}
					return str;
			}
			// Source documents and the Archives folder produce no portal HTML.
			return "";
		}
		/// <summary>
		/// Uses the same lookup as GetPortalHtml with indexed keys; for index 2, it reads "Type2",
		/// "TreeRMP2" and "TreeNodeID2".
		/// </summary>
		public override ReportDeskNode GetPortalTreeNode(NameValueCollection queryString, ReportDeskUser user, int index)
		{
			string nodeType = queryString["Type" + index];
			string nodeLink = queryString["TreeRMP" + index];
			string nodeID = queryString["TreeNodeID" + index];
			if (nodeID == null)
			{
				return ReportDeskData.FindNode(CATEGORY, new string[] {"NodeType", "Link2ID"}, new string[] {"=", "="}, new string[] {nodeType, nodeLink}, user, SecurityModes.Read);
			}
			return ReportDeskData.GetNode(int.Parse(nodeID), CATEGORY, user, SecurityModes.Read);
		}

		/// <summary>
		/// Only HTML-derived nodes get a portal link; the URL fragment comes from WordPortalHelper.
		/// </summary>
		public override bool GetPortalNodeLinkable(ReportDeskNode node, ReportDeskUser user)
		{
			try
			{
				switch((WordNodeTypes) node.NodeType)
				{
					case WordNodeTypes.ArchivedWordDocument:
					case WordNodeTypes.ArchivedRichTextDocument:
					case WordNodeTypes.PublishedWordDocument:
					case WordNodeTypes.PublishedRichTextDocument:
						return true;
				}
				return false;
			}
			catch (Exception) {return false;}
		}
		
		public override string GetPortalNodeLink(ReportDeskNode node, ReportDeskUser user, NameValueCollection queryString )
		{
			return new WordPortalHelper().GetPortalURLAddition(node);
		}

		/// <summary>
		/// Maps each type family to its portal tree image; any other type gets an empty string.
		/// </summary>
		public override string GetPortalNodeTreeImage(ReportDeskNode node, bool hasChildren, bool expanded)
		{
			string addition = "";
			switch((WordNodeTypes) node.NodeType)
			{
				case WordNodeTypes.RichTextDocument:
				case WordNodeTypes.ArchivedRichTextDocument:
				case WordNodeTypes.PublishedRichTextDocument:
					addition = "Images/DocumentBased/Word/RTF.gif";
					break;
				case WordNodeTypes.Archives:
					addition = "Images/DocumentBased/Word/Archives.gif";
					break;
				case WordNodeTypes.WordDocument:
				case WordNodeTypes.ArchivedWordDocument:
				case WordNodeTypes.PublishedWordDocument:
					addition = "Images/DocumentBased/Word/Word.gif";
					break;
			}
			return addition;
		}
		#endregion

		#region Upgrading
		#region Autoupgrade Support
		/// <summary>
		/// Only nodes still in the default document category are upgraded into this handler.
		/// </summary>
		public override bool GetSupportsAutoUpgrade(ReportDeskNode node, ReportDeskUser user)
		{
			return (node.Category == ReportDeskDefaultDocument.CATEGORY);
		}
		/// <summary>
		/// Moves a node from the default document category into this one: the blob's category
		/// first, then the node's. It keeps only the "Created By" and "Extension" attributes and
		/// sets the node type from the extension.
		/// </summary>
		public override void UpgradeDocumentHandler(Agora.ReportDesk.Common.ReportDeskNode node, ReportDeskUser user)
		{
			ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, node.Category, user);
			blob.Category = CATEGORY;
			ReportDeskData.UpdateBlob(blob, user);

			string createdBy = user.UserName;
			string extension = ".doc";
			// Attributes are read before RemoveAllAttributes wipes them. If they are missing, the
			// values fall back to the current user and ".doc".
			try { createdBy = ReportDeskData.GetAttribute(node, "Created By", user).Value.ToString(); } catch {}
			try { extension = ReportDeskData.GetAttribute(node, "Extension", user).Value.ToString(); } catch {}

			ReportDeskData.RemoveAllAttributes(node, user);
			ReportDeskData.ChangeCategory(node, CATEGORY, user);
			node.Code = ReportDeskBaseDocument.HTMLProtect(node.Title);
			short nodeType = 0;
			// As in AddFile, any extension other than ".doc" becomes rich text.
			if (extension.ToLower()==".doc")
			{
				nodeType = (short)WordNodeTypes.WordDocument;
			}
			else
			{
				nodeType = (short)WordNodeTypes.RichTextDocument;
			}
			node.NodeType = nodeType;
			ReportDeskData.UpdateNode(node, user);
			
			ReportDeskData.AddAttribute(node, new ReportDeskAttribute(node, "Created By", "Created By", "", createdBy), user);
			ReportDeskData.AddAttribute(node, new ReportDeskAttribute(node, "Extension", "File Extension", "", extension), user);
			
		}
		#endregion
		#endregion

		#region Alert Intergration
		public override bool GetSupportsAlertIntergration(ReportDeskNode node, ReportDeskUser user){return true;}
		public override bool GetSupportsAlertIntergrationDynamicMenu(ReportDeskNode node, ReportDeskUser user){return true;}
		public override bool GetSupportsAlertIntergrationScheduling(ReportDeskNode node, ReportDeskUser user){return true;}
		public override bool GetSupportsAlertIntergrationTaskViewing(ReportDeskNode node, ReportDeskUser user){return true;}
		/// <summary>
		/// Builds a serialized alert task with one Word process that extracts and publishes this
		/// node. Its task ID comes from UniqueID, and it is created by and open to other users
		/// besides the current user.
		/// </summary>
		public override string GetAlertScheduleBuffer(ReportDeskNode node, ReportDeskUser user)
		{
			Agora.Common.Alert.Tasks.Alert_Task_Word task = new Agora.Common.Alert.Tasks.Alert_Task_Word();
			task.ExtractEnabled = true;
			task.IsReportDesk = true;
			task.ReportDeskNodeID = node.NodeID + "";
			task.ReportDeskPath = node.Title;
			task.Filename = node.Title;
			task.PublishEnabled = true;
			
			Agora.Common.Alert.Tasks.Alert_Task t = new Agora.Common.Alert.Tasks.Alert_Task((double)ReportDeskCommon.UniqueID(), user.UserName, user.UserName, "");
			t.AllowOtherUserAccess = true;
			t.CreatedBy = user.UserName;
			t.Description = node.Title;  
			t.ModifiedBy = user.UserName ;
			t.ModifiedDate = System.DateTime.Now ;
			t.ServerID = 0  ;
			t.Processes.AddNew(task);
			return t.Get_SendBuffer();
		}
		/// <summary>
		/// Asks the alert server for tasks on server 0 that are either created by this user or have
		/// DepTaskID 1, and whose conditions name this node. Each task is returned as an ID and
		/// description pair.
		/// </summary>
		public override List<AlertTaskItem> GetAlertIntergrationTaskList(ReportDeskNode node, ReportDeskUser user, AlertIntergrationOptions options)
		{
			List<AlertTaskItem> ret = new List<AlertTaskItem>();
			AlertRequest request = new AlertRequest(RequestTypes.Alert);
			request.ComputerName = options.Server;
			request.Port = options.Port;
			// Doubles single quotes before the name is placed in the quoted SQL literal; for
			// example, "a'b" becomes "a''b".
			string userName = (user.UserName ?? "").Replace("'", "''");
			// The LIKE pattern uses "*" wildcards around the node ID line, followed by CR LF, so
			// ID 5 does not also match 50.
			string cmd = "Select TaskID, Description From SchedTask Where ServerID = 0 And (DepTaskID =1 Or CreatedBy = '" + userName + "') AND Conditions LIKE '*Word Report Desk Node:8=" + node.NodeID + "\r\n*'" ;
			request.Add("Request Task List Specific", cmd);
			string results = Agora.Common.Alert.Common.SendRequest(request);
			
			Agora.Engine.csScript list = new Agora.Engine.csScript() ;
			bool firstIgnore = true;
			list.Start(ref results, ref firstIgnore) ;
			AlertTaskItem item= null;
			// Results arrive as code/value pairs. Each TaskID starts a new item, and the
			// Description that follows completes it and adds it to the list.
			while (!list.EOF())
			{
				switch (list.Code)
				{
					case "TaskID":
						item = new AlertTaskItem();
						item.TaskID = (int)list.Value;
						break;
					case "Description":
						item.Description = (string)list.Value;
						ret.Add(item);						
						break;
				}
				list.MoveNext();
			}
			return ret;
		}
		/// <summary>
		/// Offers a single "Re-Extract" entry, whose key HandleAlertIntergrationMenuClick switches
		/// on.
		/// </summary>
		public override List<AlertMenuItem> GetAlertIntergrationDynamicMenu(ReportDeskNode node, ReportDeskUser user)
		{
			List<AlertMenuItem> ret = new List<AlertMenuItem>();
			AlertMenuItem item = new AlertMenuItem("Re-Extract");
			item.Title = "Re-Extract";
			ret.Add(item);
			return ret;
		} 
		/// <summary>
		/// For "Re-Extract", builds the same one-process Word task as GetAlertScheduleBuffer but
		/// returns it unserialized; any other key returns null.
		/// </summary>
		public override Alert_Task HandleAlertIntergrationMenuClick(ReportDeskNode node, ReportDeskUser user, AlertMenuItem menuItem, AlertIntergrationOptions options)
		{
			Alert_Task ret = null;
			switch (menuItem.Key)
			{
				case "Re-Extract":
					ret = new Alert_Task((double)ReportDeskCommon.UniqueID(), user.UserName, user.UserName, "");
					ret.Description = node.Title + " NetEnteprise Publish Task";
					Alert_Task_Word newAW = new Alert_Task_Word() ;
					ret.Processes.AddNew(newAW);
					newAW.ExtractEnabled = true;
					newAW.IsReportDesk = true;
					newAW.ReportDeskNodeID = node.NodeID + "";
					newAW.ReportDeskPath = node.Title;
					newAW.Filename = node.Title;
					newAW.PublishEnabled = true;
					break;
			}
			return ret; 
		}
		#endregion

		#region Creating
		public override string CreatableName{get{return "Word Document";}}
		public override string CreatedFileExtension {get{return ".doc";}}
		public override Image CreateIcon { get {return (new CommonIconManager(base.GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Word.Icons.Word.ico")).FindIcon(CommonIconStyle.Xp16)).ToBitmap(); } }
		public override bool IsCreatable{get{return true;}}
		public override bool LaunchAfterCreate{get{return true;}}
		/// <summary>
		/// Creates a WordDocument node from the embedded blank template, copying the resource byte
		/// by byte into memory and storing it as an uncompressed blob.
		/// </summary>
		public override ReportDeskNode CreateNew(string title, int parentNodeID, ReportDeskUser user)
		{
			MemoryStream memStream = new MemoryStream();
			Stream str = base.GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Word.Files.New.doc");
			int readInt = str.ReadByte();
			// An empty template resource throws before any node is created.
			if (readInt == -1)
			{
				throw new Exception("Invalid Stored New Word Document");
			}
			while (readInt != -1)
			{
				memStream.WriteByte((byte) readInt);

				readInt = str.ReadByte();
			}

			ReportDeskBlob blob = new ReportDeskBlob(CATEGORY, ReportDeskBlob.MediaTypes.UncompressedBuffer, memStream.ToArray(), 0);
			ReportDeskNode node = new ReportDeskNode(CATEGORY, parentNodeID, (short) WordNodeTypes.WordDocument, (short) DocumentCommonNodeTypes.Standard);
			node.Title = title;
			node.Code = title;
			ReportDeskData.AddNodeAndBlob(node, blob, user);
			return node;
		}
		#endregion
		#endregion
	}
}
