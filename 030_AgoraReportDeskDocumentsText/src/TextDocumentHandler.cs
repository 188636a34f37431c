using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Imaging;
using System.Collections.Specialized;

using System.Xml;

using Agora.Common.Base;  
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Common;

using Agora.ReportDesk.Documents.Text.Forms;
using Agora.ReportDesk.Documents.Publishing;

namespace Agora.ReportDesk.Documents.Text
{
	public class TextDocumentHandler : ReportDeskBaseDocument, ReportDeskPortalHelperHandler, ReportDeskSettingsHandler
	{
		public TextDocumentHandler() : base(CATEGORY, FILE_EXTENSIONS )
		{
		}

		public const int     CATEGORY        = 100500;
		public const string  FILE_EXTENSIONS = ".txt";
		public const string  IconKey      = "TextDocumentIcon";

		private const string BLOB_KEY = "BLOB_SECURITY_PASSWORD_PLACEHOLDER";

		#region Installation Details
		public override string DocumentHandlerDeveloper
		{
			get { return "Example Software"; }
		}

		public override Version DocumentVersion
		{
			get
			{
				return new Version(1, 0, 1);
			}
		}

		public override string DocumentHandlerShortDescription
		{
			get
			{
				//The String that will show up in the Installed Modules Tree, in the "Name" column beside the the icon.
				return "Text";
			}
		}

		public override string DocumentHandlerLongDescription
		{
			get
			{
				//The Long Descriptive string that will show up in the Installed Modules Tree, in the "Description" column.
				return "Text File Document Handler";
			}
		}

		#endregion

		#region Base Functionality
		public override string GetIconStoreKey(ReportDeskNode node,  ReportDeskUser user)
		{
			//This is the string that identifies what icon should be used for a node, based upon it's category.
			return CATEGORY + "_" + FILE_EXTENSIONS;
		}

		public override System.Drawing.Icon GetIcon(ReportDeskNode node, ReportDeskUser user)
		{
			return new CommonIconManager(this.GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Text.Icons.TextFile.ico")).FindIcon(CommonIconStyle.TrueColour16);
		}

		public override ReportDeskNode AddFile(string filename, int parentNodeID, ReportDeskUser user)
		{
			//This should add a file to the repository, and return the node, that represents the file.
			// 'filename' is the complete path to the file being added.
			// 'ParentNodeID' is the ID of the node, that should be the parent of the node created.

			//Check the File Exists
			if(!System.IO.File.Exists(filename))
			{
				throw new Exception("Cannot file file '" + filename + "'");
			}

			//Create the Node, and BLOB, using the information provided
			ReportDeskNode nNode = ReportDeskData.AddFile(CATEGORY, parentNodeID, (short) ReportDeskSecurity.SecurityModes.Read, (short) ReportDeskSecurity.SecurityModes.CanModify, filename, ReportDeskBlob.MediaTypes.UncompressedFile, user);

			//Set the Title of it to the filename
			nNode.Title= System.IO.Path.GetFileName(filename);
			
			//Set the Short Name to the filename without the extension
			nNode.Code= System.IO.Path.GetFileNameWithoutExtension(filename);

			//Update the Node in the repository
			ReportDeskData.UpdateNode(nNode, user);

			//Return the Node
			return nNode;
		}
		#endregion

		#region Save Functionality
		public override bool GetIsSaveable(ReportDeskNode node,  ReportDeskUser user)
		{
			//This function should return true, if the node provided can be Saved as.
			return true;
		}

		public override string GetSaveableFilters(ReportDeskNode node,  ReportDeskUser user)
		{
			//This function should return a string of filters separated by pipes ("|"). "Display Name(*.ext)|*.ext". It should return the filters that match the node.
			return "All Text Files(*.txt)|*.txt";
		}
		public override void SaveFileHere(string filename, ReportDeskNode node,  ReportDeskUser user)
		{
			//This function should get the file data from the repository, and save it to 'filename'. 
			//It will be called after 'GetIsSaveable()' has returned 'true'.
			//'filename' includes the path, and the .extension, along with everything else needed to specify the file.

			ReportDeskBlob blob;
			blob = ReportDeskData.GetBlob(node.BlobID, node.Category, user);
			ReportDeskCommon.WriteDataToFile(blob, filename, BLOB_KEY);
		}
		#endregion

		#region Update Functionality
		public override bool GetIsUpdateable(ReportDeskNode node,  ReportDeskUser user)
		{
			//This function should return true, if the node provided can be Updated from an external file
			return true;
		}

		public override string GetUpdateableFilters(ReportDeskNode node,  ReportDeskUser user)
		{
			//This function should return a string of filters separated by pipes ("|"). "Display Name(*.ext)|*.ext". It should return the filters that match the node.
			return "All Text Files(*.txt)|*.txt";			
		}

		public override void UpdateWithFile(string filename, ReportDeskNode node, ReportDeskUser user)
		{
			//This is the reverse of the function SaveFileHere(). The repository BLOB should be replaced by the file data found at 'filename'
			ReportDeskBlob blob;
			blob = ReportDeskData.GetBlob(node.BlobID, node.Category, user);
			blob.SetBinaryData(ReportDeskBlob.MediaTypes.UncompressedFile, ReportDeskCommon.GetBinaryData(filename));
			ReportDeskData.UpdateBlob(blob, user);
		}
		#endregion

		#region Launch Functionality 
	 
		public override bool GetIsLaunchable(ReportDeskNode node,  ReportDeskUser user)
		{
			//Indicate if the document can be launched in a helper application. This will exclude previews which have a different function.
			return true;
		}

		public override byte[] GetLaunchableFile(ReportDeskNode node, ReportDeskUser user)
		{
			//Returns the file data that will be launched in a helper application.
			ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, node.Category, user);
			return blob.GetBinaryData(BLOB_KEY);
		}
		#endregion

		#region Preview Functionality
		private static Forms.frmPreview fPreview = null;
		
		public override bool GetIsPreviewable(ReportDeskNode node,  ReportDeskUser user)
		{
			//Indicate if an associated preview can be supported by the document
			return true;
		}

		public override Panel GetPreview(ReportDeskNode node,  ReportDeskUser user, IWin32Window parent)
		{
			//Create/return a panel with a preview control embedded
 
			if (fPreview == null)
			{
				fPreview = new Forms.frmPreview();
			}

			ReportDeskBlob blob;
			if (node.Link2ID >0)
				blob = ReportDeskData.GetBlob(node.Link2ID, node.Category, user);
			else
				blob = ReportDeskData.GetBlob(node.BlobID, node.Category, user);
			HtmlHelper helper = new HtmlHelper();
			helper.startPage();
			helper.startBody(0, 0, 0, 0);
			string previewText = System.Text.Encoding.UTF8.GetString(blob.GetBinaryData(BLOB_KEY));
			helper.add(node.Link2ID > 0 ? previewText : System.Net.WebUtility.HtmlEncode(previewText));
			helper.endBody();
			helper.endPage();
			fPreview.setPreviewHTML(helper.ToString());
			return fPreview.getPreviewPanel();
		}

		public override void CleanUpPreview(ReportDeskNode node,  ReportDeskUser user)
		{
			//Free up memory, or dispose of time consuming objects, that were created as part of the Preview
		}

		#endregion

		#region Settings functionality
		public override bool GetSupportsSettings()
		{
			return true;
		}

		public override ReportDeskSettingsHandler GetSettingsHandler()
		{
			//This function provides you the opportunity to re-direct the Settings Request, to another Handler. An example would be, if you were doing many small Settings User Interface items, this function could return a common Extension handler.
			return this;
		}
		#endregion

		#region ReportDeskSettings Implementation
 
		private static string _fontName = "Arial";
		private static System.Drawing.Color _foreColour = System.Drawing.Color.Black;
		private static System.Drawing.Color _backColour = System.Drawing.Color.White;
		private static int _fontSize = 12;

		public void ApplySettingsChanges()
		{
			if(fSettings == null)
				throw new Exception("Settings Form Not Initialized");

			_fontSize = fSettings.FontSize;
			_fontName = fSettings.FontName;
			_backColour = fSettings.BackgroundColour;
			_foreColour = fSettings.ForegroundColour;
		}

		public void CheckSettingsForApplying()
		{
			if(fSettings == null)
				throw new Exception("Settings Form Not Initialized");

			fSettings.checkSettings();
		}

		public string GetSettingsName()
		{
			return "TextDocument";
		}

		private static Forms.frmSettings fSettings = null;
		public Panel GetSettingsPanel()
		{
			if (fSettings == null)
			{
				fSettings = new Forms.frmSettings(this);
			}
			return fSettings.getSettingsPanel();
		}

		public string GetSettingsResourceName()
		{
			return "Icons.TextFile.ico";
		}

		public string GetSettingsTitle()
		{
			return "@TEXT_DOCUMENT";
		}

		public void LoadDefaultSettings()
		{
			_fontName = "Arial";
			_fontSize = 12;
			_backColour = System.Drawing.Color.White;
			_foreColour = System.Drawing.Color.Black;
		}

		public void LoadSettingsFromXML(XmlTextReader reader)
		{
			int depth = reader.Depth;
			String element = "";

			while (reader.Read())
			{

				switch (reader.NodeType)
				{
					case XmlNodeType.Element:
						element = reader.Name;
						break;

					case XmlNodeType.EndElement:
						if (reader.Depth == depth)
							return;

						break;

					case XmlNodeType.Text:
						switch (element)
						{
							case "FontName":
								_fontName = reader.Value;
								break;
							case "FontSize":
								_fontSize = Int32.Parse(reader.Value);
								break;
							case "BackgroundColor":
								_backColour = Color.FromArgb(Int32.Parse(reader.Value));
								break;
							case "ForegroundColor":
								_foreColour = Color.FromArgb(Int32.Parse(reader.Value));
								break;
						}
						break;

					case XmlNodeType.Attribute:

						break;
				}
			}
		}

		public void SaveSettingsToXML(XmlTextWriter w)
		{
			w.WriteStartElement("FontName");
			w.WriteString(_fontName);
			w.WriteEndElement();

			w.WriteStartElement("FontSize");
			w.WriteString("" + _fontSize);
			w.WriteEndElement();

			w.WriteStartElement("BackgroundColor");
			w.WriteString("" + _backColour.ToArgb());
			w.WriteEndElement();

			w.WriteStartElement("ForegroundColor");
			w.WriteString("" + _foreColour.ToArgb());
			w.WriteEndElement();
		}

		public void LoadStoredSettingsIntoControls()
		{
			if (fSettings == null)
			{
				fSettings = new Forms.frmSettings(this);
			}

			fSettings.setSettings(_fontName, _fontSize, _backColour, _foreColour);
		}



		#endregion

		#region ReportDeskSettingsHandler Events
		private SettingsChangedHandler settingsChanged;

		public event SettingsChangedHandler SettingsChanged
		{
			add
			{
				settingsChanged += value;
			}
			remove 
			{
				settingsChanged -= value;
			}
		}

		public void fireInternalSettingsChangedEvent()
		{
			if (settingsChanged != null)
			{
				settingsChanged();
			}
		}
		#endregion

		#region Publishable Functionality
		public override bool GetIsPublished(ReportDeskNode node, ReportDeskUser user)
		{
			//This function should return true if the node IsPublished, which is the case when it has a publish link Link2ID.
			return node.Link2ID != 0;
		}

		public override bool GetIsPublishable(ReportDeskNode node, ReportDeskUser user)
		{ 
			return true;
		}

		public override ReportDeskPublishingOptions GetDefaultPublishingOptions(ReportDeskDefaultSettings defaultSettings, string lastPublishBuffer, bool republish, ReportDeskNode node, ReportDeskUser user, bool isFromAutomation)
		{
			try
			{
				TextPublishingOptions options = new TextPublishingOptions(defaultSettings, _fontName, _foreColour, _backColour, _fontSize);
				if(lastPublishBuffer.Length > 0)
					options.FromBuffer(lastPublishBuffer);
			
				return options;
			}
			catch(Exception)
			{
			}

			return new TextPublishingOptions(defaultSettings, _fontName, _foreColour, _backColour, _fontSize);
		}

		public override ReportDeskPublishingOptions GetPublishingOptions(ReportDeskDefaultSettings defaultSettings, string lastPublishBuffer, bool republish, ReportDeskNode node, ReportDeskUser user)
		{
			//If Republish = true, the options from the lastPublishBuffer are used as they are.
			//If Republish = false, a dialog is opened, initialized with the last options used, so they can be changed.
			TextPublishingOptions options = new TextPublishingOptions(defaultSettings, _fontName, _foreColour, _backColour, _fontSize);

			if (lastPublishBuffer.Length > 0)
				options.FromBuffer(lastPublishBuffer);

			if (republish)
				return options;

			ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, node.Category, user);
			frmPublish dialog = new frmPublish(options, System.Text.Encoding.UTF8.GetString(blob.GetBinaryData(BLOB_KEY)));
			FireRequestEngineFormTranslation(dialog);
			if(dialog.ShowDialog() == DialogResult.Cancel)
			{
				throw new Exception(TranslateValue(new TranslationRequest("@PUBLISH_CANCEL"), "Publishing Cancelled"));
			}

			return options;
		}

		public override bool GetIsPrimaryItem(ReportDeskNode node, ReportDeskUser user)
		{
			//Indicate to the asynchronous services that this report should be the first node published before another report can be published that references this report.
			return true;
		}

		protected override void InternalPublishNode(ReportDeskNode node, ReportDeskPublishingOptions options, ReportDeskUser user, bool isFromAutomation)
		{
			//Do what has to be done to publish the node, using options.
			ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, node.Category, user);
			string Text = System.Text.Encoding.UTF8.GetString(blob.GetBinaryData(BLOB_KEY));
			TextPublishingOptions myOptions = (TextPublishingOptions)options;
			HtmlHelper helper = new HtmlHelper();
			helper.add("<DIV style=\"background-color:" + System.Drawing.ColorTranslator.ToHtml(myOptions.BackColor)+";width:100%;height:100%;\" />\r\n");
			helper.add("<Font style=\"font-size:"+myOptions.FontSize+"pt;font-family:"+System.Net.WebUtility.HtmlEncode(myOptions.FontName)+";color:"+System.Drawing.ColorTranslator.ToHtml(myOptions.ForeColor)+"\">");
			helper.add(System.Net.WebUtility.HtmlEncode(Text).Replace("\r\n","<br>").Replace("\t","&nbsp;&nbsp;&nbsp;"));
			helper.add("</Font>");
			helper.add("</DIV>");
			helper.endPage();

			blob = new ReportDeskBlob(CATEGORY, ReportDeskBlob.MediaTypes.UncompressedBuffer, System.Text.Encoding.UTF8.GetBytes(helper.ToString()), 0);
			ReportDeskData.AddBlob(blob, user);

			//Remove any old publishing information
			if(node.Link2ID != 0)
				ReportDeskData.RemoveBlob(node.Link2ID, user);

			node.Link2ID = blob.BlobID;
			ReportDeskData.UpdateNode(node, user);
		}

		public override bool GetIsPortalDisplayable(ReportDeskNode node, ReportDeskUser user)
		{
			//This indicates that +when a RDPortal is published+, that this document can be shown in the portal.
			return node.Link2ID > 0;
		}

		public override ReportDeskPortalHelperHandler GetPortalHelperHandler(ReportDeskNode node, ReportDeskUser user)
		{
			return this;
		}
		#endregion

		#region Report Desk Test Portal Helper Handler implimentation
		private PortalPropertiesChangedHandler propertiesChanged;

		public event PortalPropertiesChangedHandler PortalPropertiesChanged
		{
			add
			{
				propertiesChanged += value;
			}
			remove 
			{
				propertiesChanged -= value;
			}
		}

		protected void FirePropertiesChanged()
		{
			if (propertiesChanged != null)
			{
				propertiesChanged();
			}
		}


		public string GetPortalTreeReferenceURLPart(ReportDeskNode node, int index)
		{
			// Provides the GET request string for showing a reference to this node in the tree navigation page.
			// node           - The selected ReportDesk node
			// index          - The node index in the ReportDesk chain. 0 is the selected node. 1 is the next node down, etc
			//RETURNS 
			// the URL to add to a GET search string to provide the dynamic context of the portal
			return "&TextTreeID" + index + "=" + node.NodeID;
		}

		public string GetPortalURLAddition(ReportDeskNode node)
		{
			return "&TextID=" + node.NodeID;
		}

		public bool GetRequiresPortalHelperPanel()
		{
			return false;
		}

		public Panel GetPortalHelperPanel()
		{
			return null;
		}

		public string GetPortalHelperTitle()
		{
			return null;
		}
		#endregion


		#region Report Desk Test Portal Handler Implimentation
		public override string GetPortalHtml(NameValueCollection queryString, string imagePath, string sessionID, ReportDeskUser user, int pageAcross, int pageDown, bool returnBaseHTML)
		{
			string sNodeID = queryString["TextID"];
			if (sNodeID == null)
			{
				throw new Exception("Cannot Find Text Node ID");
			}
			int nodeID = Int32.Parse(sNodeID);
			ReportDeskNode node = ReportDeskData.GetNode(nodeID, CATEGORY, user, ReportDeskSecurity.SecurityModes.Read);
			if (node.Link2ID == 0)
			{
				throw new Exception("Text Document Has Not Been Published");
			}
			ReportDeskBlob blob = ReportDeskData.GetBlob(node.Link2ID, node.Category, user);
			
			HtmlHelper html = new HtmlHelper();
			if(returnBaseHTML)
			{
				html.startPage();
				html.startBody(0, 0, 0, 0);
			}
			html.add(System.Text.Encoding.UTF8.GetString(blob.GetBinaryData(BLOB_KEY)));
			if(returnBaseHTML)
			{
				html.endBody();
				html.endPage();
			}

			return html.ToString();
		}

		public override ReportDeskNode GetPortalTreeNode(NameValueCollection queryString, ReportDeskUser user, int index)
		{
			//Returns the relevent ReportDesk node, based upon the portal GET request string.
			// queryString  - The GET request query string
			// index        - The node index in the ReportDesk node chain. 0 is the selected node, 1 is the next node down, etc
			//RETURNS 
			// The ReportDesk node corrosponding to the request
			string sNodeID = queryString.Get("TextTreeID" + index);
			if (sNodeID == null)
			{
				throw new Exception("Could Not Find Tree Node Information");
			}
			int nodeID = Int32.Parse(sNodeID);
			return ReportDeskData.GetNode(nodeID, CATEGORY, user, ReportDeskSecurity.SecurityModes.Read);
		}

		public override bool GetPortalNodeLinkable(ReportDeskNode node, ReportDeskUser user)
		{
			//Indicates if the Portal Node is Linkable or not (if it is linkable then it will show up in the treeview).
			try
			{
				return node.Link2ID > 0;
			}
			catch (Exception)
			{
			}

			return false;
		}

		public override string GetPortalNodeLink(ReportDeskNode node, ReportDeskUser user, System.Collections.Specialized.NameValueCollection queryString)
		{
			//Returns the URL to use for this node. The return value starts with a '&'.
			return "&TextID=" + node.NodeID;
		}

		public override string GetPortalNodeTreeImage(ReportDeskNode node, bool hasChildren, bool expanded)
		{
			//Returns Text Image path
			return "Images/DocumentBased/Text/TextFile.gif";
		}

		#endregion

		#region AUTO UPGRADE
		public override bool GetSupportsAutoUpgrade(ReportDeskNode node, ReportDeskUser user)
		{
			return (node.Category == ReportDeskDefaultDocument.CATEGORY);
		}

		public override void UpgradeDocumentHandler(ReportDeskNode node, ReportDeskUser user)
		{

			ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, node.Category, user);
			blob.Category = CATEGORY;
			ReportDeskData.UpdateBlob(blob, user);


			string sCreatedBy = user.UserName;
			string sExtension = FILE_EXTENSIONS;

			try
			{
				sCreatedBy = ReportDeskData.GetAttribute(node, "Created By", user).Value.ToString();
			}
			catch (Exception)
			{ }

			try
			{
				sExtension = ReportDeskData.GetAttribute(node, "Extension", user).Value.ToString();
			}
			catch (Exception)
			{ }

			ReportDeskData.RemoveAllAttributes(node, user);


			ReportDeskData.ChangeCategory(node, TextDocumentHandler.CATEGORY, user);

			node.Code = HTMLProtect(node.Title);
			
			ReportDeskData.UpdateNode(node, user);
			
			ReportDeskData.AddAttribute(node, new ReportDeskAttribute(node, "Created By", "Created By", "", sCreatedBy), user);
			ReportDeskData.AddAttribute(node, new ReportDeskAttribute(node, "Extension", "File Extension", "", sExtension), user);
		}
		#endregion

		#region REMOVE URL
		public override void CleanUpExtraObjects(ReportDeskNode node, ReportDeskUser user, ref bool cancel)
		{
			try
			{
				if (node.Link2ID > 0)
					ReportDeskData.RemoveBlob(node.Link2ID, user);
			}
			catch (Exception)
			{
			}
		}
		#endregion

		#region Create New Document
		public override bool IsCreatable
		{
			get { return true; }
		}

		public override string CreatableName
		{
			get { return "Text Document"; }
		}

		public override ReportDeskNode CreateNew(string title, int parentNodeID, ReportDeskUser user)
		{
			ReportDeskNode rdn = new ReportDeskNode(CATEGORY, parentNodeID, (short)ReportDeskSecurity.SecurityModes.Read, (short)ReportDeskSecurity.SecurityModes.CanModify);
			rdn.Title = title;

			ReportDeskBlob rdb = new ReportDeskBlob(Category, ReportDeskBlob.MediaTypes.UncompressedBuffer, new byte[] {}, 0);
			ReportDeskData.AddNodeAndBlob(rdn, rdb, user);
			return rdn;
		}

		public override bool LaunchAfterCreate
		{
			get { return true; }
		}

		public override string CreatedFileExtension
		{
			get
			{
				return TextDocumentHandler.FILE_EXTENSIONS;
			}
		}

		public override Image CreateIcon
		{
			get { return GetIcon(null, null).ToBitmap(); }
		}

		public override string NewFileName
		{
			get { return "New Text Document"; }
		}
		#endregion
	}
}
