/*
 * Imports a compressed workbook file as a report node and, before publishing, rebuilds the
 * publishing options from that workbook's saved archives. The publishing path saves the stored
 * file to a temp directory, restores a zip file from its byte-swapped form, extracts it, and reads
 * the archive index into _archiveMem. It then opens each archive's embedded Jet database and
 * recursively builds a tree of PublishedArchive and PublishedSheet entries from the Las_00_Tree
 * table. Cleanup methods remove the blobs that a workbook, sheet or document node points at
 * through numbered attributes. Settings live in static fields that every instance shares and that
 * are created lazily on first use.
 */
using System;
using System.Data;
using System.Data.Odbc;
using System.Data.OleDb;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using System.Runtime.InteropServices;
using System.Diagnostics;

using LsSpreadToHTML;
using TXTextControl;
using Xceed.FileSystem;
using Xceed.Zip;

using Agora.Common.Alert;

using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents.Publishing;

using Agora.ReportDesk.Documents.Executive.Publishing;

using Agora.ReportDesk.Documents.Executive.Forms;
using Agora.ReportDesk.Documents.Executive.Debug;
using Agora.Engine;

namespace Agora.ReportDesk.Documents.Executive
{
	public partial class ReportDeskExecutiveDocument : ReportDeskBaseDocument, ReportDeskSettingsHandler
	{
		/// <summary>
		/// Category code passed to the base constructor; CleanUpWorksheet and CleanUpDocument also
		/// use it when they fetch page blobs.
		/// </summary>
		public const int CATEGORY = 100100;
		private const string LASTUSEDPUBLISHOPTIONS = "LastUsedPubOptions";
		private const string FILEEXTENSION = ".ice";

		// server images
		private const string ImageWorkbookOpen =			"Workbook Open";
		private const string ImageWorkbookClosed =			"Workbook Closed";
		private const string ImagePrimarySheet =			"Exec Primary Sheet";
		private const string ImageDrilldown =				"Exec Drilldown";
		private const string ImageBreakoutHeader =			"Exec Breakout Header";
		private const string ImageBreakoutSheet =			"Exec Breakout Sheet";
		private const string ImageExpand =					"Exec Expand";
		private const string ImageTransactions =			"Exec Transactions";
		private const string ImageFilter =					"Exec Filter";
		private const string ImageChart =					"Exec Chart";
		private const string ImageDocument =				"Exec Document";
		private const string ImageCube =					"Exec Cube";
		private const string ImageWorksheet =				"Exec Worksheet";
		private const string ImageNamedRange =				"Exec Named Range";
		private const string ImageArchives =				"Exec Archives";
		private const string ImageNamedRanges =				"Exec Named Ranges";
		/// <summary>
		/// Equals the number of image name constants declared above.
		/// </summary>
		private const int ImageCount = 16;

		/// <summary>
		/// Static, so every document instance shares one preview form, one settings form and one
		/// settings object.
		/// </summary>
		private static Forms.frmPreview _previewForm = null;
		private static Forms.VisionExecutiveSettingsForm _settingsForm = null;
		private static VisionExecutiveSettings _settings = null;

		/// <summary>
		/// Archive index loaded by publish_LoadArchiveMemoryFile; GetDefaultPublishingOptions reads
		/// Count and item[i].SID and item[i].Code from it.
		/// </summary>
		private ArchiveFileStructure _archiveMem;

		private const string Attribute_ArchiveVersion =		"Archive Version";
		private const string Attribute_ArchiveComments =	"Archive Comments";
		private const string Attribute_ArchiveDescription =	"Archive Description";
		private const string Attribute_ArchiveCreatedBy =	"Archive Created By";
		private const string Attribute_ArchiveCreatedDate =	"Archive Created Date";
		private const string Attribute_ArchiveModifiedBy =	"Archive Modified By";
		private const string Attribute_ArchiveModifiedDate = "Archive Modified Date";
		private const string Attribute_OrginalFileSize =	"Orginal File Size";
		private const string Attribute_ArchivesCount =		"Archive Count";
		private const string Attribute_PublishDate =		"Published Date";
		private const string Attribute_PublishedBy =		"Published By";
		private const string DrillPathAttributeKey =		"Exec Drill Paths";

		/// <summary>
		/// Base path for every temp file built during publishing, joined by plain string
		/// concatenation. On a failed publish the whole directory is deleted unless the debug mode
		/// keeps temp data.
		/// </summary>
		private string _tempDirectory = "";

		private int _relativeMountPoint;

		/// <summary>
		/// Stays null until ClearDebugLog creates it, and until then DebugLog returns a fixed
		/// placeholder message instead of log text.
		/// </summary>
		private StringBuilder _debugLog = null;
		public string DebugLog
		{
			get
			{
				if (_debugLog == null)
					return "Debug Log Has Not Been Used Yet";
				else
					return _debugLog.ToString();
			}
		}

		public void ClearDebugLog()
		{
			_debugLog = new StringBuilder();
		}

		private int _publishedCount = 0;

		public ReportDeskExecutiveDocument()
			:base(CATEGORY,FILEEXTENSION)
		{
		}

		public override string DocumentHandlerDeveloper
		{
			get
			{
				return "Dorveren Perth";
			}
		}

		public override Version DocumentVersion
		{
			get
			{
				return new Version(1, 1, 0);
			}
		}

		public override string DocumentHandlerShortDescription
		{
			get
			{
				return "Vision Executive";
			}
		}

		public override string DocumentHandlerLongDescription
		{
			get
			{
				return "Vision Executive Workbook Document Handler";
			}
		}
		
		#region Settings Changed
		private SettingsChangedHandler _settingsChangedHandler = null;
		public void fireExecutiveSettingsChanged()
		{
			if (_settingsChangedHandler != null)
				_settingsChangedHandler();
		}
		#endregion 

		#region Publish Utilities
		/// <summary>
		/// Reads the whole file into memory. If the first two bytes already match the zip
		/// signature, it returns success without touching the file; otherwise it swaps byte pairs
		/// in the leading block and rewrites the file. Failures come back as a result carrying the
		/// exception rather than being thrown.
		/// </summary>
		private ReportDeskResult publish_UnMangleVisionWorkbook(string filename)
		{
			if (!File.Exists(filename))
				return new ReportDeskResult(base.TranslateValue(new TranslationRequest("@FIND_COULDNOT%").AddParameter(filename, false), "Cannot find file '" + filename + "' to unmangle"));
			
			FileStream fileIn = null;
			try
			{
				byte[] buffer = new byte[new FileInfo(filename).Length];
				fileIn = File.OpenRead(filename);
				fileIn.Read(buffer, 0, buffer.Length);
				fileIn.Close();

				byte tempByte = 0;
				// check for correct zip header
				if (buffer[0] == 0x50 && buffer[1] == 0x4b)
					return new ReportDeskResult();
                                                              
				//else unmangle all the 1000 first bytes of the file (500 words)
				for (int i=0;i<=1000;i=i+2)
				{
					// Each swap trades bytes i and i+1, so "AB CD" becomes "BA DC". Running the
					// same swap twice gives back the original bytes.
					tempByte = buffer[i];
					buffer[i] = buffer[i+1];
					buffer[i+1] = tempByte;
				}

				// The original is moved aside to a .tmp name so that OpenWrite creates a fresh
				// file under the original name holding the full rewritten buffer.
				File.Move(filename,filename+".tmp");
				fileIn = File.OpenWrite(filename);
				fileIn.Write(buffer,0,buffer.Length);
				fileIn.Close();
				return new ReportDeskResult();
			}
			catch(Exception e)
			{
				return new ReportDeskResult(e);
			}
			finally
			{
				if (fileIn != null)
					fileIn.Close();

				// Runs on every path, so the .tmp copy never outlives this call.
				if (File.Exists(filename+".tmp"))
					File.Delete(filename+".tmp");
			}
		}

		/// <summary>
		/// The archiveDir argument must end with a path separator, because the index file name is
		/// appended directly; the caller passes the temp directory plus "Archive\\". A missing
		/// index file gives a failed result with a message rather than an exception.
		/// </summary>
		private ReportDeskResult publish_LoadArchiveMemoryFile(string archiveDir)
		{
			if (!File.Exists(archiveDir+"LsArchive.mem"))
				return new ReportDeskResult("No Archives Have Been Saved In This Workbook");
							
			BinaryReader ins = null;
			try
			{
				ins = new BinaryReader(new FileStream(archiveDir + "LsArchive.mem",FileMode.Open));
				AtomFileHeaderStructure header = new AtomFileHeaderStructure();
				header.readFromBinaryReader(ins);
				_archiveMem = new ArchiveFileStructure();
				_archiveMem.readFromBinaryReader(ins);
				// The index file has a header before the archive structure and another after it.
				// Both headers are read into the same object and otherwise ignored.
				header.readFromBinaryReader(ins);
				return new ReportDeskResult();
			}
			catch (Exception ex)
			{
				return new ReportDeskResult(ex);
			}
			finally
			{
				if (ins != null)
					ins.Close();
			}
		}
		#endregion

		#region Show Help Functions

		/// <summary>
		/// Wraps the message in a minimal HTML page whose body has a margin of 5 on each side.
		/// </summary>
		private string getErrorPage(string errorMessage)
		{
			HtmlHelper helper = new HtmlHelper();
			helper.startPage();
			helper.startBody(5,5,5,5);
			helper.add(errorMessage);
			helper.endBody();
			helper.endPage();
			return helper.ToString();
		}
		#endregion
		
		#region Settings Handler
		#region Settings Handling Functions
		
		/// <summary>
		/// Creates the shared settings object and settings form on first use. If the form
		/// constructor throws, _settingsForm stays null and the next call tries again. The form is
		/// built with the instance that first triggered it.
		/// </summary>
		private void checkSettingsObjects()
		{
			if (_settings == null)
				_settings = new VisionExecutiveSettings();
			
			if (_settingsForm == null)
			{
				try
				{
					_settingsForm = new VisionExecutiveSettingsForm(this);
				}
				catch (Exception)
				{
					_settingsForm = null;
				}
			}
		}
		#endregion

		#region ReportDeskSettingsHandler members

		#region Properties

		public override bool SupportsAborting
		{
			get { return true; }
		}

		public VisionExecutiveSettings Settings
		{
			get 
			{
				checkSettingsObjects();
				return _settings;
			}
		}

		#endregion

		#region Methods

		public override bool GetSupportsSettings()
		{
			return true;
		}

		public override ReportDeskSettingsHandler GetSettingsHandler()
		{
			return this;
		}

		public string GetSettingsName()
		{
			return "VisionExecutive";
		}

		public void LoadDefaultSettings()
		{
			checkSettingsObjects();
			_settings.loadDefaults();
		}

		public void LoadSettingsFromXML(XmlTextReader reader)
		{
			checkSettingsObjects();
			_settings.loadFromXML(reader);
		}

		/// <summary>
		/// Unlike ApplySettingsChanges and CheckSettingsForApplying, this silently does nothing
		/// when the form could not be created.
		/// </summary>
		public void LoadStoredSettingsIntoControls()
		{
			checkSettingsObjects();
			if (_settingsForm!=null)
				_settingsForm.loadStoredSettingsIntoControls();
		}

		public void SaveSettingsToXML(XmlTextWriter w)
		{
			checkSettingsObjects();
			_settings.saveToXML(w);
		}

		public void ApplySettingsChanges()
		{
			checkSettingsObjects();
			if (_settingsForm!=null)
				_settingsForm.applySettingsChanges();
			else
				throw new Exception("Could not create settings panel");
		}

		public Panel GetSettingsPanel()
		{
			checkSettingsObjects();
			if (_settingsForm==null)
				throw new Exception("Could not create settings panel");
			
			return _settingsForm.getSettingsPanel();
		}

		public string GetSettingsTitle()
		{
			return "@VISION_EXEC_WK";
		}

		public void CheckSettingsForApplying()
		{
			checkSettingsObjects();
			if (_settingsForm!=null)
				_settingsForm.checkSettingsForApplying();
			else
				throw new Exception("Could not create settings panel");
		}

		public string GetSettingsResourceName()
		{
			return "Icons.Preferences.ico";
		}

		#endregion

		#endregion
		#endregion

		/// <summary>
		/// Dispatches on the node subtype: sheet-like subtypes share CleanUpWorksheet, and any
		/// other subtype needs no extra cleanup. An exception raised here sets cancel so the caller
		/// can stop the removal.
		/// </summary>
		public override void CleanUpExtraObjects(ReportDeskNode node, ReportDeskUser user, ref bool cancel)
		{
			try
			{
				switch((ExecSubNodeType)node.NodeSubType)
				{
					case ExecSubNodeType.WorkbookFile:
						CleanUpWorkbook(node,user);
						break;

					case ExecSubNodeType.Sheet:
					case ExecSubNodeType.Worksheet:
					case ExecSubNodeType.Cube:
					case ExecSubNodeType.NamedRange:
						CleanUpWorksheet(node,user);
						break;

					case ExecSubNodeType.Document:
						CleanUpDocument(node,user);
						break;
				}
			}
			catch (Exception)
			{
				cancel = true;
			}
		}

		/// <summary>
		/// Each blob is removed independently, so a missing drill-path attribute does not stop the
		/// publish-options blob from being removed.
		/// </summary>
		private void CleanUpWorkbook(ReportDeskNode node, ReportDeskUser user)
		{
			try
			{
				// Attribute values hold blob IDs as decimals, hence the double cast to reach the
				// int ID.
				ReportDeskData.RemoveBlob((int)(decimal)ReportDeskData.GetAttribute(node,DrillPathAttributeKey,user).Value,user);
			}
			catch(Exception){}

			try
			{
				ReportDeskData.RemoveBlob((int)(decimal)ReportDeskData.GetAttribute(node,LASTUSEDPUBLISHOPTIONS,user).Value,user);
			}
			catch(Exception){}
		}

		/// <summary>
		/// Removes the header and footer blobs first, then either the paged blobs or the images of
		/// the single sheet blob. Every error is swallowed, so cleanup never fails the caller.
		/// </summary>
		private void CleanUpWorksheet(ReportDeskNode node, ReportDeskUser user)
		{
			try
			{
				ReportDeskBlob sheetBlob=null;
				removeHeadersAndFootersFrom(node,user);
			 
				
				// A zero BlobID means the sheet was stored as a grid of pages: Other holds the row
				// page count and Other2 the column page count. For example, 2 and 3 give six
				// attributes, "Page (1,1)" through "Page (2,3)".
				if (node.BlobID == 0)
				{
					// loop to cleanup all sheets
					int rowPageCount = node.Other;
					int colPageCount = node.Other2;
					
					for (int rowPage=1;rowPage<=rowPageCount;rowPage++)
					{
						for (int colPage=1;colPage<=colPageCount;colPage++)
						{
							try
							{	
								// The blob's own Other field holds its image count. Images are
								// removed before the page blob itself.
								sheetBlob = ReportDeskData.GetBlob((int)(decimal)ReportDeskData.GetAttribute(node,"Page ("+rowPage+","+colPage+")",user).Value,Documents.Executive.ReportDeskExecutiveDocument.CATEGORY,user);
								removeImagesFromNode(node,sheetBlob.Other,rowPage,colPage,user);
								ReportDeskData.RemoveBlob(sheetBlob,user);
							}
							catch(Exception){} // if not found, no blob there anyway, don't worry
						}
					}
				}
				else
				{
					// A single-blob sheet keeps its images under page (1,1) and is only cleaned
					// when it has at least one image.
					sheetBlob = ReportDeskData.GetBlob(node.BlobID,node.Category,user);
					if(sheetBlob.Other > 0)
						removeImagesFromNode(node,sheetBlob.Other,1,1,user);
				}
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		/// A document has exactly one page, whose blob is found through Link1ID and whose images
		/// sit under page (1,1).
		/// </summary>
		private void CleanUpDocument(ReportDeskNode node, ReportDeskUser user)
		{
			try
			{
				ReportDeskBlob sheetBlob=null;
				removeHeadersAndFootersFrom(node,user);
			 
				//only handle for the one page that the documnet has
				sheetBlob = ReportDeskData.GetBlob(node.Link1ID,Documents.Executive.ReportDeskExecutiveDocument.CATEGORY,user);
				removeImagesFromNode(node,sheetBlob.Other,1,1,user);
			}
			catch(Exception)
			{
			}			
		}

		/// <summary>
		/// Image attributes are numbered from 1 up to imageCount, for example "Page (1,2) Image 3".
		/// Each missing attribute is skipped on its own, so gaps do not stop the loop.
		/// </summary>
		private void removeImagesFromNode(ReportDeskNode node, int imageCount, int rowPage, int columnPage, ReportDeskUser user)
		{
			for (int imageCounter=1;imageCounter<=imageCount;imageCounter++)
			{
				try
				{
					ReportDeskData.RemoveBlob((int)(decimal)ReportDeskData.GetAttribute(node,"Page ("+rowPage+","+columnPage+") Image "+imageCounter,user).Value,user);
				}
				catch(Exception){} // if not found, no blob there anyway, don't worry
			}
		}

		/// <summary>
		/// Header and footer image attributes are numbered from 0, unlike page images, so a count
		/// of 2 removes "Header Footer 0" and "Header Footer 1". A missing count attribute skips
		/// the image loop entirely.
		/// </summary>
		private void removeHeadersAndFootersFrom(ReportDeskNode node, ReportDeskUser user)
		{
			try
			{
				ReportDeskData.RemoveBlob((int)(decimal)ReportDeskData.GetAttribute(node,"Sheet Header",user).Value,user);
			}
			catch(Exception){} // if not found, no blob there anyway, don't worry

			try
			{
				ReportDeskData.RemoveBlob((int)(decimal)ReportDeskData.GetAttribute(node,"Sheet Footer",user).Value,user);
			}
			catch(Exception){} // if not found, no blob there anyway, don't worry

			try
			{
				int headerFooterImageCount = (int)(decimal)ReportDeskData.GetAttribute(node,"Header Footer Image Count",user).Value;
				
				if (headerFooterImageCount>0)
				{
					for (int i=0;i<headerFooterImageCount;i++)
					{
						try
						{
							ReportDeskData.RemoveBlob((int)(decimal)ReportDeskData.GetAttribute(node,"Header Footer "+i,user).Value,user);
						}
						catch(Exception){} // if not found, no blob there anyway, don't worry
					}
				}
			}
			catch(Exception){}
		}

		/// <summary>
		/// Handle the add file document process, don't save the file here, that is
		/// done in the base class automatically
		/// </summary>
		/// <param name="filename"></param>
		/// <param name="parentNodeID"></param>
		/// <param name="user"></param>
		public override ReportDeskNode AddFile(string filename, int parentNodeID, ReportDeskUser user)
		{
			// create a new node
			ReportDeskNode node = ReportDeskData.AddFile(Category,parentNodeID,0,0,filename,ReportDeskBlob.MediaTypes.CompressedFile,user);

			// set up the new workbook node
			node.Title = System.IO.Path.GetFileName(filename);
			// Title keeps the extension while Code drops it. GetDefaultPublishingOptions later
			// finds the saved workbook in the temp directory under this Title.
			node.Code = System.IO.Path.GetFileNameWithoutExtension(filename);
			ReportDeskData.UpdateNode(node,user);

			// extract the drill paths
			ExtractDrillPathsFromFile(filename,node,user);

			// store the file size
			FileInfo info = new FileInfo(filename);
			// The size is taken from the file on disk at import time and stored as an attribute of
			// the new node.
			ReportDeskAttribute attr = new ReportDeskAttribute(node,Attribute_OrginalFileSize,"Orginal File Size Of Ice File","",info.Length);
			ReportDeskData.AddAttribute(node,attr,user);
		
			// return the created node
			return node;
		}

		/// <summary>
		/// A workbook counts as published as soon as its node has any child node.
		/// </summary>
		public override bool GetIsPublished(ReportDeskNode node, ReportDeskUser user)
		{
			return ReportDeskData.NodeHasChildren(node.NodeID,user);
		}

		/// <summary>
		/// Progress reports steps 1 to 4 for saving, decoding, unzipping and loading the archive
		/// index, then spreads 5 to 100 over the archives. Abort is checked after each stage. Any
		/// failure deletes the temp directory unless the debug mode keeps it, and then rethrows.
		/// </summary>
		public override ReportDeskPublishingOptions GetDefaultPublishingOptions(ReportDeskDefaultSettings defaultSettings, string lastPublishBuffer, bool republish, ReportDeskNode node, ReportDeskUser user, bool isFromAutomation)
		{
			try
			{
				// Defaults publish every sheet with headers and footers, but no named ranges;
				// CreateSheet copies these flags onto each entry it creates.
				Publishing.PublishingOptions options = new Publishing.PublishingOptions(defaultSettings);
				options.PublishFooters = true;
				options.PublishHeaders = true;
				options.PublishEveryNamedRange = false;
				options.PublishEverySheet = true;
				options.AllowExpandCollapse = true;
				options.PublishStatic = true;

				string attachmentPath = "";

				SetProgress(TranslateValue(new TranslationRequest("@SAVING%").AddParameter("@VISION_EXEC_WK", true),"Saving Vision Executive Workbook To Disk"),1);

				if (Aborted)
				{
					TranslationRequest request = FireRequestEngineTranslation("@ABORTED");
					throw new Exception(request.Translated?request.TranslatedValue:"Aborted");
				}
			
				ReportDeskResult result = publish_SaveWorkbookToTempDirectory(node,user);
				if (!result.Success)
				{
					SetProgress(100);
					result.Throw();
				}

				// The workbook is expected under the node title, which AddFile set from the
				// imported file name.
				string workbookPath = _tempDirectory+node.Title;
				options.TempDirectory = _tempDirectory;
            
				// unmangle the workbook
				SetProgress(TranslateValue(new TranslationRequest("@DATA_DECODING%").AddParameter("@VISION_EXEC_WK", true),"Decoding Vision Executive Workbook"),2);
				if (Aborted)
				{
					TranslationRequest request = FireRequestEngineTranslation("@ABORTED");
					throw new Exception(request.Translated?request.TranslatedValue:"Aborted");
				}
			
				// Must run before extraction, because a byte-swapped file cannot be opened as a
				// zip.
				result = publish_UnMangleVisionWorkbook(workbookPath);
				if (!result.Success)
				{
					SetProgress(100);
					result.Throw();
				}

				// explode the workbook
				SetProgress(TranslateValue(new TranslationRequest("@DATA_UNZIP%").AddParameter("@VISION_EXEC_WK", true),"Unzipping Vision Executive Workbook"),3);
				if (Aborted)
				{
					TranslationRequest request = FireRequestEngineTranslation("@ABORTED");
					throw new Exception(request.Translated?request.TranslatedValue:"Aborted");
				}

				result = publish_ExtractWorkbookTempDirectory(node,user, attachmentPath);

				if (!result.Success)
				{
					SetProgress(100);
					result.PrefixError("Failed To Extract To Temp Directory").Throw();
				}
			
				// load up all the archive information
				SetProgress(TranslateValue(new TranslationRequest("@ARCHIVE_LOADIF"),"Loading Archive Information"),4);
				if (Aborted)
				{
					TranslationRequest request = FireRequestEngineTranslation("@ABORTED");
					throw new Exception(request.Translated?request.TranslatedValue:"Aborted");
				}

				// The archive folder produced by extraction holds the LsArchive.mem index and one
				// AR_<SID>.zip per archive.
				result = publish_LoadArchiveMemoryFile(options.TempDirectory+"Archive\\");
				if (!result.Success)
				{
					SetProgress(100);
					result.PrefixError("Failed To Load Archive Information").Throw();
				}
	
				// A workbook with zero archives is reported as an error instead of returning empty
				// options.
				int archiveCount = _archiveMem.Count;
				if (archiveCount==0)
				{
					SetProgress(100);
					throw new Exception(this.TranslateValue(new TranslationRequest("@ARCHIVE_NT_DEF").AddParameter(node.Title, false),"No Archives Defined In "+node.Title));
				}

				PublishedArchive archive = null;
				DiskFile dFile =null;
				OleDbConnection _atom=null;
				ZipArchive zFile = null;
				// Each archive entry is added to options before its sheets are read, so the order
				// of entries follows the index order.
				for	(int i=0;i<archiveCount;i++)
				{
					try
					{
						archive = new PublishedArchive();
						archive.Description = _archiveMem.item[i].Code;
						archive.PlaceHolder = true;
						archive.SID = _archiveMem.item[i].SID;
						options.Add(archive);		

						// Each archive zip is named by its SID and opened with a per-archive
						// decryption password derived from that SID.
						dFile = new DiskFile(options.TempDirectory + "Archive\\" + "AR_" + _archiveMem.item[i].SID + ".zip");
						zFile = new ZipArchive(dFile);
						zFile.DefaultDecryptionPassword = "I" + _archiveMem.item[i].SID + "R";
					
						AbstractFolder zf = zFile.GetFolder("Database");
						AbstractFile af = zf.GetFile("atom.mdb");
						// The database is copied out of the zip because OLE DB needs a real file
						// path; the copy overwrites any earlier one.
						af.CopyTo(new DiskFile(options.TempDirectory + "Archive\\" + "AR_" + _archiveMem.item[i].SID+"\\atom.mdb"), true);
					
						_atom = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source="+options.TempDirectory + "Archive\\" + "AR_" + _archiveMem.item[i].SID + "\\atom.mdb");
						_atom.Open();

						archive.PromptsDecode(GetPromptInformation(_atom));
						archive.DecodeDrillProfiles(GetDrillProfileInformation(_atom));

						// MacroID 0 with ParentSheetID -1 selects the top-level sheets.
						// CreateSheet then recurses into their children.
						CreateSheet(options,"SELECT * FROM Las_00_Tree WHERE MacroID=0 AND ParentSheetID=-1 ORDER BY SheetID",_atom,archive,null,zFile);
						_atom.Close();

						options.ArchiveCount++;
					}
					catch(Exception e)
					{
						// The connection is closed before the rethrow, and the failure of any one
						// archive ends the whole publish.
						if (_atom!=null)
							_atom.Close();
						throw e;
					}

					// For example, with 4 archives the first reports 0.25*95 = 23.75, truncated to
					// 23, plus 5, giving 28. The last archive always reports 100.
					SetProgress((int)((((double)(i+1))/((double)archiveCount))*95)+5);
					if (Aborted)
					{
						TranslationRequest request = FireRequestEngineTranslation("@ABORTED");
						throw new Exception(request.Translated?request.TranslatedValue:"Aborted");
					}
				}
			
				SetProgress(100);

				// A republish builds fresh options from the archives and then overlays the
				// previously saved choices from the XML buffer.
				if (republish)
				{
					options.LoadFromXML(lastPublishBuffer);
				}
			
				return options;
			}
			catch(Exception ex)
			{
				if (!ExecutiveDebugModes.Instance.LeaveTempData)
				{
					try
					{
						Directory.Delete(_tempDirectory,true);
					}
					catch(Exception){}
				}
				throw ex;
			}
			finally
			{
				// Runs on success and failure alike, so the progress display always ends at 100.
				SetProgress(100);
			}
		}

		/// <summary>
		/// Returns the first Main row of category 30 in the register, or an empty string when there
		/// is no row or the query fails.
		/// </summary>
		private string GetPromptInformation(OleDbConnection _atom)
		{
						
			OleDbCommand comm=null;
			try
			{
				comm = _atom.CreateCommand();
				comm.CommandText = "SELECT ValueText FROM Las_00_Register WHERE MacroID=0 AND SheetID=0 AND Category=30 AND Code='Main'";

				OleDbDataReader r = comm.ExecuteReader(CommandBehavior.SingleResult);
				if (r.Read())
					return (string)r["ValueText"];
				return "";
			}
			catch(Exception)
			{
				return "";
			}
			finally
			{
				comm.Dispose();
			}
		}

		/// <summary>
		/// Appends every category 500 register value in reader order with no separator, and returns
		/// an empty string if anything fails.
		/// </summary>
		private string GetDrillProfileInformation(OleDbConnection _atom)
		{
			StringBuilder b = new StringBuilder();

			OleDbCommand comm=null;
			try
			{
				comm = _atom.CreateCommand();
				comm.CommandText = "SELECT ValueText FROM Las_00_Register WHERE MacroID=0 AND SheetID=0 AND Category=500";

				OleDbDataReader r = comm.ExecuteReader(CommandBehavior.SingleResult);
				while(r.Read())
					b.Append((string)r["ValueText"]);
				return b.ToString();
			}
			catch(Exception)
			{
				return "";
			}
			finally
			{
				comm.Dispose();
			}
		}

		/// <summary>
		/// Depth-first walk of the sheet tree: each row becomes a PublishedSheet, which is attached
		/// to the archive or to its parent and then recursed into using its own ID as the parent
		/// ID. Any named ranges found in its chart file become child entries that appear before its
		/// child sheets.
		/// </summary>
		private void CreateSheet(Publishing.PublishingOptions options, string sql, OleDbConnection _atom,PublishedArchive archive,PublishedSheet parentSheet,ZipArchive zFile)
		{
			OleDbDataAdapter adapter=null;
			DataSet ds=null;
			PublishedSheet sheet=null;

			adapter = new OleDbDataAdapter(sql,_atom);
			ds = new DataSet();
			adapter.Fill(ds); 

			// Counts every query, including those that return no rows. For example, a root with
			// two childless sheets makes three calls, so TotalCount grows by 3.
			options.TotalCount++;
			if (ds.Tables["Table"].Rows.Count==0)
				return;

			for (int i=0;i<ds.Tables["Table"].Rows.Count;i++)
			{
				decimal sheetID = (decimal)ds.Tables["Table"].Rows[i]["SheetID"];
				decimal parentSheetID = (decimal)ds.Tables["Table"].Rows[i]["ParentSheetID"];
				short depth = (short)ds.Tables["Table"].Rows[i]["Depth"];
				short category = (short)ds.Tables["Table"].Rows[i]["Category"];
				string description = (string)ds.Tables["Table"].Rows[i]["Description"];
				int outputMedia = (short)ds.Tables["Table"].Rows[i]["OutputMedia"];

				bool containsChart = false;
								
				sheet = new PublishedSheet();
				sheet.Published = options.PublishEverySheet;
				sheet.PlaceHolder = true;
				sheet.Archive = archive;
				sheet.OutputMedia =outputMedia;
				sheet.Description = description;
                TranslationRequest request = new TranslationRequest("@ARCHIVE_LOAD%");
				request.AddParameter(archive.Description, false);
				request.AddParameter(description, false);
				FireRequestEngineTranslation(request);
                if (!request.Translated)
                    request.TranslatedValue = "Loading Archive " + archive.Description + " - " + description;
                SetProgress(request.TranslatedValue);
                // This only leaves the current level, but each enclosing loop checks Aborted again
                // on its next row, so the abort works its way back up the tree.
                // GetDefaultPublishingOptions then throws after the archive.
                if (Aborted)
                    return;

				// The sheet is attached before its details are filled in, so siblings stay in
				// ORDER BY SheetID order.
				if (parentSheet == null)
					archive.Add(sheet);
				else
					parentSheet.Add(sheet);

				sheet.SheetCategory = (VisionExecutiveSheetCategory)category;
				sheet.SheetID = ProtectSheetID(sheetID);
				// Only primary, expand and breakout sheets are searched for a chart file and named
				// ranges.
				switch ((VisionExecutiveSheetCategory)category)
				{
					case VisionExecutiveSheetCategory.PrimarySheet:
						containsChart = true;
						break;

					case VisionExecutiveSheetCategory.Expand:
						containsChart = true;
						break;

					case VisionExecutiveSheetCategory.BreakoutSheet:
						containsChart = true;
						break;

					case VisionExecutiveSheetCategory.Drilldown:
						break;

					case VisionExecutiveSheetCategory.Transactions:
						break;

					case VisionExecutiveSheetCategory.Filter:
						break;

					case VisionExecutiveSheetCategory.BreakoutHeader:
						break;

					case VisionExecutiveSheetCategory.Cube:
						break;
				}

				try
				{
					// The security mask is set only when exactly one SecView row exists; an empty
					// or unparsable value leaves the default mask unchanged.
					DataSet secSet = this.getValueFromVisionAtomDatabase("SELECT ValueText FROM Las_00_Register WHERE SheetID="+sheet.SheetID+" AND MacroID=0 AND Code='SecView'",_atom);
					if (secSet.Tables["Table"].Rows.Count == 1)
					{
						try
						{
							sheet.DefaultSecMask = this.buildExtractSecMaskFromAtomValue((string)secSet.Tables["Table"].Rows[0]["ValueText"]);
						}
						catch(Exception){}
					}
				}
				catch(Exception)
				{}	

				// A missing or failing cube query leaves CubeQueryBuffer as an empty string, not
				// null.
				if (sheet.OutputCube)
				{
					IDbCommand comm=null;
					IDataReader reader=null;
					try
					{
						comm = _atom.CreateCommand();
						comm.CommandText = "SELECT ValueText FROM Las_00_Register WHERE MacroID=0 AND SheetID="+sheet.SheetID+" AND Category=200 AND Code='CubeQueryBuf'";
						comm.CommandType = CommandType.Text;
						reader = comm.ExecuteReader();
						sheet.CubeQueryBuffer = "";
						if (reader.Read())
							sheet.CubeQueryBuffer = reader["ValueText"].ToString();
					}
					catch(Exception)
					{
						sheet.CubeQueryBuffer = "";
					}
				}
				
				if (containsChart)
				{
					// check for the temp ss6 file
					try
					{
						// The chart file name replaces the dot in the protected ID, so sheet
						// 12.5000 looks for X12_5000.ss6 in the zip's Extract folder. The file is
						// copied into the archive's own Extract folder before loading.
						if(zFile.RootFolder.GetFolder("Extract").GetFile("X" + sheet.SheetID.Replace(".", "_") + ".ss6").Exists)
						{
							zFile.RootFolder.GetFolder("Extract").GetFile("X" + sheet.SheetID.Replace(".", "_") + ".ss6"
								).CopyTo(new DiskFile(options.TempDirectory
									+ "Archive\\" + "AR_" + archive.SID + "\\"
									+ "Extract\\" + "X"
									+ sheet.SheetID.Replace(".", "_") + ".ss6"), true);

							LsSpreadToHTML.LsSpr2HTMLClass converter = new LsSpreadToHTML.LsSpr2HTMLClass();
							string namedRange = "";
							// Named ranges are listed only when both loadSpreadFile and
							// extractNamedRanges return false.
							if (!converter.loadSpreadFile(options.TempDirectory + "Archive\\"
								+ "AR_" + archive.SID + "\\"
								+ "Extract\\" + "X" + sheet.SheetID.Replace(".", "_") + ".ss6"))
								if (!converter.extractNamedRanges())
								{
									for (short k=1;k<=converter.getNamedRangeCount();k++)
									{
										namedRange = converter.getNamedRangeAt(k);
										// Only names that both start and end with an underscore
										// are skipped: "_x_" is hidden, while "_x" and "x_" are
										// kept. Each kept range shares the parent's SheetID and
										// stores its 1-based index k.
										if (!namedRange.StartsWith("_") || !namedRange.EndsWith("_")) // hide private ones
										{
											PublishedSheet namedSheet = new PublishedSheet();
											namedSheet.Published = options.PublishEveryNamedRange;
											namedSheet.PlaceHolder = options.PublishEveryNamedRange;
											namedSheet.Archive = sheet.Archive;
											namedSheet.Description = namedRange;
											namedSheet.SheetID = sheet.SheetID;
											namedSheet.IsNamedRange = true;
											namedSheet.NamedRangeID = k;
							
											sheet.Add(namedSheet);
										}
									}
								}

							converter.CleanUp();
							converter = null;
						}
					}
					catch(Exception){}
				}

				// The child query uses the protected form of the ID so the SQL literal always has
				// a dot and four decimals, whatever the culture.
				CreateSheet(options,"SELECT * FROM Las_00_Tree WHERE MacroID=0 AND ParentSheetID="+ProtectSheetID(sheetID)+" ORDER BY SheetID",_atom,archive,sheet,zFile);
			}
		}
		
		/// <summary>
		/// Combines the integer part with the last four characters of the "#.0000" format, so the
		/// culture's decimal separator never reaches the result. For example, 12.5 gives "12" plus
		/// "5000", which is "12.5000", and 0.25 gives "0" plus "2500" from ".2500", which is
		/// "0.2500".
		/// </summary>
		internal static string ProtectSheetID(decimal sheetID)
		{
			return ((long)sheetID).ToString()+"."+sheetID.ToString("#.0000").Substring(sheetID.ToString("#.0000").Length-4);
		}

		/// <summary>
		/// Splits on CR and LF separately, so a CRLF ends up as an empty part, which the loop
		/// skips. Each remaining line contributes the integer after its last '='. For example,
		/// "A=1\r\nB=2" yields [1,2,0,0,0,0,0,0,0]. An empty value throws, and CreateSheet swallows
		/// that.
		/// </summary>
		private int[] buildExtractSecMaskFromAtomValue(string value)
		{
			if (value.Length == 0)
				throw new Exception("No Security View Information Found");

			int[] secMask = new int[9];
			string[] parts = value.Split(new char[]{'\r','\n'});
			int y=0;
			for (int i=0;i<parts.Length;i++)
			{
				if (parts[i].Length>0)
				{
					secMask[y] = int.Parse(parts[i].Substring(parts[i].LastIndexOf("=")+1));
					y++;
				}
			}
			return secMask;
		}

		/// <summary>
		/// Fills a new DataSet, whose single result lands in a table named "Table", the name that
		/// callers index.
		/// </summary>
		private DataSet getValueFromVisionAtomDatabase(string sql, OleDbConnection atom)
		{
			OleDbDataAdapter adapter= new OleDbDataAdapter(sql,atom);;
			DataSet ds = new DataSet();;
			adapter.Fill(ds);
			return ds;
		}
	}
}
