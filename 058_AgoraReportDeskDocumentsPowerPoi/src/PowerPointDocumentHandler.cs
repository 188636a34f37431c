/*
 * Handles PowerPoint presentations stored as blobs. It saves, updates and launches the original
 * .ppt file, and publishes it into one JPEG slide node per slide. Publishing writes the
 * presentation to a temp file and converts it with the PP2Jpg converter. The new slide nodes are
 * built under a temporary node and moved beneath the presentation only after every slide has been
 * stored. Slides are previewed in a shared form and rendered in the portal as an image tag, with
 * query-string routing delegated to PortalHelper. Nodes of the default document category can also
 * be upgraded into this category.
 */
using System;
using System.IO;
using System.Text;
using System.Drawing;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Collections.Specialized;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents.PowerPoint.Preview;
using Agora.ReportDesk.Documents.PowerPoint.Publishing;
using Agora.ReportDesk.Documents.Publishing;
using PP2Jpg;
using Agora.Common.Base;

namespace Agora.ReportDesk.Documents.PowerPoint
{
    public class PowerPointDocumentHandler : ReportDeskBaseDocument
    {
        /// <summary>
        /// Every data-layer call for nodes and blobs passes this category, so blobs and nodes of
        /// this handler are looked up under it.
        /// </summary>
        public const int CATEGORY = 100700;
        /// <summary>
        /// A presentation node holds the original file. Each published slide node holds one JPEG
        /// image and points back to the presentation through Link2ID.
        /// </summary>
        public enum PowerPointNodeTypes
        {
            PresenationFile = 0,
            PublishedSlide = 1
        }
        /// <summary>
        /// This single extension is used for the icon key, the save filter, the temp file name and
        /// the default Extension attribute.
        /// </summary>
        private const string FILEEXTENSIONS = ".ppt";
        public PowerPointDocumentHandler()
            : base(CATEGORY, FILEEXTENSIONS)
        { }
        /// <summary>
        /// Shared by every handler instance; it is created on the first preview and reused
        /// afterwards.
        /// </summary>
        static Preview.frmPreview _frmPreview = null;
        #region Public Overrides

        /// <summary>
        /// Gives ".ppt_0" for presentations and ".ppt_1" for slides, so the icons cached for the
        /// two types stay apart.
        /// </summary>
        public override string GetIconStoreKey(ReportDeskNode node, ReportDeskUser user)
        {
            return FILEEXTENSIONS + "_" + node.NodeType;
        }
        /// <summary>
        /// Loads 16-pixel XP-style icons from embedded resources; an unknown node type throws.
        /// </summary>
        public override System.Drawing.Icon GetIcon(ReportDeskNode node, ReportDeskUser user)
        {
            switch (node.NodeType)
            {
                case (int)PowerPointNodeTypes.PublishedSlide: return new CommonIconManager(this.GetType().Assembly.GetManifestResourceStream(typeof(PowerPointDocumentHandler), "Icons.PowerPointPublished.ico")).FindIcon(CommonIconStyle.Xp16);
                case (int)PowerPointNodeTypes.PresenationFile: return new CommonIconManager(this.GetType().Assembly.GetManifestResourceStream(typeof(PowerPointDocumentHandler), "Icons.PowerPoint.ico")).FindIcon(CommonIconStyle.Xp16);
                default:
                    throw new Exception("Unknown PowerPoint Node Type");
            }
        }
        /// <summary>
        /// The node is created first and then updated, because Title and Code are set after AddFile
        /// returns. For example, "C:\Decks\Q1.ppt" gives Title "Q1.ppt" and Code "Q1".
        /// </summary>
        public override ReportDeskNode AddFile(string filename, int parentNodeID, ReportDeskUser user)//If This Returns Non Null Then You Also Did A Copy To Blob
        {
            ReportDeskNode node = ReportDeskData.AddFile(CATEGORY, parentNodeID, 0, 0, filename, ReportDeskBlob.MediaTypes.UncompressedFile, user);
            node.Title = Path.GetFileName(filename);
            node.Code = Path.GetFileNameWithoutExtension(filename);
            ReportDeskData.UpdateNode(node, user);
            return node;

        }
        public override string DocumentHandlerDeveloper
        {
            get { return "Example Software Team"; }
        }

        public override string DocumentHandlerLongDescription
        {
            get { return "Microsoft PowerPoint Presentation Document Handler"; }
        }

        public override string DocumentHandlerShortDescription
        {
            get { return "PowerPoint"; }
        }

        public override Version DocumentVersion
        {
            get { return new Version(1, 0, 0); }
        }

        /// <summary>
        /// Only presentations can be saved; any exception, such as one from a null node, yields
        /// false.
        /// </summary>
        public override bool GetIsSaveable(ReportDeskNode node, ReportDeskUser user)
        {
            try
            {
                switch (node.NodeType)
                {
                    case (int)PowerPointNodeTypes.PresenationFile:
                        return true;
                    default:
                        return false;
                }
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Produces "PowerPoint Files (*.ppt)|*.ppt".
        /// </summary>
        public override string GetSaveableFilters(ReportDeskNode node, ReportDeskUser user)
        {
            return "PowerPoint Files (*" + FILEEXTENSIONS + ")|*" + FILEEXTENSIONS;
        }

        public override void SaveFileHere(string filename, ReportDeskNode node, ReportDeskUser user)
        {
            ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, CATEGORY, user);
            ReportDeskCommon.WriteDataToFile(blob, filename, "BLOB_SECURITY_PASSWORD_PLACEHOLDER");
        }

        /// <summary>
        /// Updating follows the saving rules, so only a presentation's file can be replaced.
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
        /// Replaces the bytes of the existing blob in place. Slide nodes are left untouched, so
        /// they still show the old content until the next publish.
        /// </summary>
        public override void UpdateWithFile(string filename, ReportDeskNode node, ReportDeskUser user)
        {
            ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, CATEGORY, user);
            blob.SetBinaryData(ReportDeskBlob.MediaTypes.UncompressedFile, ReportDeskCommon.GetBinaryData(filename));
            ReportDeskData.UpdateBlob(blob, user);
        }

        public override bool GetIsLaunchable(ReportDeskNode node, ReportDeskUser user)
        {
            return (node.NodeType == (int)PowerPointNodeTypes.PresenationFile);
        }

        public override byte[] GetLaunchableFile(ReportDeskNode node, ReportDeskUser user)
        {
            ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, CATEGORY, user);
            return blob.GetBinaryData("BLOB_SECURITY_PASSWORD_PLACEHOLDER");
        }

        public override bool GetSupportsSubPublishing(ReportDeskNode node, ReportDeskUser user)
        {
            return true;
        }

        /// <summary>
        /// A slide publishes through its presentation, which is found through the slide's Link2ID.
        /// </summary>
        public override ReportDeskNode GetPublishableNode(ReportDeskNode node, ReportDeskUser user)
        {
            switch (node.NodeType)
            {
                case (int)PowerPointNodeTypes.PresenationFile:
                    return node;

                case (int)PowerPointNodeTypes.PublishedSlide:
                    return ReportDeskData.GetNode(node.Link2ID, CATEGORY, user, ReportDeskSecurity.SecurityModes.Read);

                default:
                    throw new Exception("Unknown Node Type");
            }
        }

        /// <summary>
        /// A node counts as published when it has any child nodes, which publishing creates as
        /// slides.
        /// </summary>
        public override bool GetIsPublished(ReportDeskNode node, ReportDeskUser user)
        {
            return ReportDeskData.NodeHasChildren(node.NodeID, user);
        }

        public override bool GetIsPublishable(ReportDeskNode node, ReportDeskUser user)
        {
            return true;
        }

        public override bool GetIsPrimaryItem(ReportDeskNode node, ReportDeskUser user)
        {
            return node.NodeType == (int)PowerPointNodeTypes.PresenationFile;
        }

        /// <summary>
        /// Default and automated publishing leaves hidden slides out without asking.
        /// </summary>
        public override ReportDeskPublishingOptions GetDefaultPublishingOptions(ReportDeskDefaultSettings defaultSettings, string lastPublishBuffer, bool republish, ReportDeskNode node, ReportDeskUser user, bool isFromAutomation)
        {
            PublishingOptions options = new PublishingOptions(defaultSettings);
            options.PublishHiddenSlide = false;
            return options;
        }

        /// <summary>
        /// A republish reuses the previous options buffer; if that buffer fails to parse, the user
        /// is asked instead. Yes includes hidden slides, No excludes them, and Cancel aborts by
        /// throwing.
        /// </summary>
        public override ReportDeskPublishingOptions GetPublishingOptions(ReportDeskDefaultSettings defaultSettings, string lastPublishBuffer, bool republish, ReportDeskNode node, ReportDeskUser user)
        {
            try
            {
                if (republish)
                    return PublishingOptions.FromBuffer(lastPublishBuffer, defaultSettings);
            }
            catch (Exception) { }

            PublishingOptions options = new PublishingOptions(defaultSettings);
            DialogResult res = MessageBox.Show(TranslateValue(new TranslationRequest("@PUBLISH_HID_S?"), "Publish Hidden Slides"), ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
            if (res == DialogResult.Cancel)
                throw new Exception(TranslateValue(new TranslationRequest("@PUBLISH_CANCEL"), "Publishing Cancelled"));

            //Fill In Options
            options.PublishHiddenSlide = (res == DialogResult.Yes);
            return options;
        }
        /// <summary>
        /// The old slides are deleted only after the new ones have been moved under the
        /// presentation. An exception or cancel before that point therefore leaves the previous
        /// slides in place.
        /// </summary>
        protected override void InternalPublishNode(ReportDeskNode node, ReportDeskPublishingOptions options, ReportDeskUser user, bool isFromAutomation)
        {
            string fileName = "";
            string destDir = "";
            PublishingOptions po = (PublishingOptions)options;
            ReportDeskNode tmpNode = null;

            try
            {
                ReportDeskBlob blob = null;
                ReportDeskNode nodeSlide = null;

                // Captured before any new nodes exist, so this list holds only the slides from the
                // previous publish.
                List<ReportDeskNode> al = ReportDeskData.GetChildNodes(node.NodeID, user, ReportDeskSecurity.SecurityModes.Read);

                //CREATE TMP NODE
                tmpNode = new ReportDeskNode(CATEGORY, -1, 0, 0);
                tmpNode.Title = "PowerPoint Tmp Publish Node";
                
                // The finally block treats a NodeID of -1 as a node that was never stored and
                // skips deleting it.
                ReportDeskData.AddNode(tmpNode, user);

                //RETRIEVE POWERPOINT FILE
                blob = ReportDeskData.GetBlob(node.BlobID, CATEGORY, user);

                //CREATE TMP FILE
                fileName = ReportDeskCommon.WriteDataToTempFile(blob.GetBinaryData("BLOB_SECURITY_PASSWORD_PLACEHOLDER"),
                    ReportDeskCommon.UniqueID() + FILEEXTENSIONS);

                // Uses a unique temp subfolder with a trailing backslash, so the slide file names
                // below can be appended directly.
                destDir = System.IO.Path.GetTempPath() + ReportDeskCommon.UniqueID() + @"\";
                System.IO.Directory.CreateDirectory(destDir);

                //CONVERT PPT FILE TO JPG
                bool cancel = false;
                // Progress is reported at 5, 90 and 99 percent. A listener may set cancel, and
                // each check then throws the translated cancel message.
                FirePublishingEventChanged(5, "Publishing Powerpoint Document", ref cancel);

                if (cancel)
                    throw new Exception(FireRequestEngineTranslation("@PUBLISH_CANCEL").TranslatedValue);

                PP2Jpg.PPConvertClass cl = new PPConvertClass();

                
                // A true return from the converter means failure here. PowerPointFound tells a
                // conversion error apart from PowerPoint being absent.
                if (cl.ConvertPowerPoint(fileName, destDir, po.PublishHiddenSlide))
                {
                    if (cl.PowerPointFound)
                        throw new Exception(cl.ErrorMessage);
                    else
                        throw new Exception("PowerPoint Was Not Found On This Machine");
                }

                FirePublishingEventChanged(90, "Storing slides", ref cancel);

                if (cancel)
                    throw new Exception(FireRequestEngineTranslation("@PUBLISH_CANCEL").TranslatedValue);

                //CREATE NEW NODES WITH FOLLOWING VALES
                string ContentTitle = "";

                // Slides are numbered from 1. For example, slide 3 is read from SlideImg3.jpg and
                // gets Code "Slide3" and DisplayOrder 3.
                for (int i = 1; i <= cl.SlideCount; i++)
                {
                    ContentTitle = cl.GetSlideNameAt((short)i);
                    blob = ReportDeskData.AddBlob(CATEGORY, destDir + "SlideImg" + i + ".jpg", 0, ReportDeskBlob.MediaTypes.UncompressedFile, user);

                    // Link2ID is set to the presentation so that GetPublishableNode and the portal
                    // RMP lookup can find it from the slide.
                    nodeSlide = new ReportDeskNode(CATEGORY, tmpNode.NodeID, (short)PowerPointNodeTypes.PublishedSlide, 0);
                        nodeSlide.Title = ContentTitle;
                        nodeSlide.Code = "Slide" + i;
                        nodeSlide.DisplayOrder = i;
                        nodeSlide.Link2ID = node.NodeID;
                        nodeSlide.BlobID = blob.BlobID;                        

                    ReportDeskData.AddNode(nodeSlide,user);
                }

                FirePublishingEventChanged(99, "Cleaning up results", ref cancel);

                if (cancel)
                    throw new Exception(FireRequestEngineTranslation("@PUBLISH_CANCEL").TranslatedValue);

                //CLEAN UP RESULTS

                List<ReportDeskNode> alChilderns = ReportDeskData.GetChildNodes(tmpNode.NodeID, user, ReportDeskSecurity.SecurityModes.Read);
                // Moves every new slide from the temporary node to the presentation.
                foreach (ReportDeskNode childrenNode in alChilderns)
                {
                    childrenNode.Move(node.NodeID);
                    ReportDeskData.UpdateNode(childrenNode, user);
                }

                // Removes the previous publish's slides now that the replacements are in place.
                foreach (ReportDeskNode nd in al)
                    ReportDeskBaseDocument.DeleteNode(nd, user);
            }
            finally
            {
                // The temporary node is removed whether publishing succeeded or failed.
                if (tmpNode != null && tmpNode.NodeID != -1)
                    DeleteNode(tmpNode, user);
                
                // Cleanup errors are ignored, since the temp file or folder may never have been
                // created if an earlier step failed.
                try { File.Delete(fileName); Directory.Delete(destDir, true); }
                catch (Exception) { }
            }
        }

        public override bool GetIsPreviewable(ReportDeskNode node, ReportDeskUser user)
        {
            return node.NodeType == (int)PowerPointNodeTypes.PublishedSlide;
        }

        /// <summary>
        /// The slide blob is written to a uniquely named temp JPEG and loaded into the shared form,
        /// and the temp file is removed in the finally block.
        /// </summary>
        public override Panel GetPreview(ReportDeskNode node, ReportDeskUser user, IWin32Window parent)
        {
            string tmpFilename = "";

            try
            {  
                //Setup Preview
                if (_frmPreview == null)
                    _frmPreview = new Preview.frmPreview();

                ReportDeskBlob blob = null;

                blob = ReportDeskData.GetBlob(node.BlobID, CATEGORY, user);
                tmpFilename = ReportDeskCommon.WriteDataToTempFile(blob.GetBinaryData("BLOB_SECURITY_PASSWORD_PLACEHOLDER"), ReportDeskCommon.UniqueID() + ".jpg");

                _frmPreview.LoadImage(tmpFilename);
                
                return _frmPreview.GetPanel();

            }
            finally
            {
                try { File.Delete(tmpFilename); }
                catch (Exception) { }
            }
        }
        /// <summary>
        /// A presentation is shown in the portal only once it has children from publishing; slides
        /// are always shown.
        /// </summary>
        public override bool GetIsPortalDisplayable(ReportDeskNode node, ReportDeskUser user)
        {
            switch (node.NodeType)
            {
                case (int)PowerPointNodeTypes.PresenationFile:
                    return ReportDeskData.NodeHasChildren(node.NodeID, user);

                case (int)PowerPointNodeTypes.PublishedSlide:
                    return true;

                default:
                    return false;
            }
        }
        public override ReportDeskPortalHelperHandler GetPortalHelperHandler(ReportDeskNode node, ReportDeskUser user)
        {
            return new Portal.PortalHelper();
        }
        /// <summary>
        /// A failed resolve is rethrown. A presentation renders as an empty string. A slide's image
        /// is written to imagePath as Code.jpg, and the image tag refers to it under
        /// Images/SessionBased/{sessionID}/.
        /// </summary>
        public override string GetPortalHtml(NameValueCollection queryString, string imagePath, string sessionID, ReportDeskUser user, int pageAcross, int pageDown, bool returnBaseHTML)
        {
            ReportDeskResult result = Portal.PortalHelper.ResolveNode(queryString, user, pageAcross, pageDown);
            if (!result.Success)
                result.Throw();

            ReportDeskNode node = result.ExtraObject as ReportDeskNode;

            switch (node.NodeType)
            {
                case (int)PowerPointNodeTypes.PresenationFile:
                    return "";
            }

            //PowerPoint Branch
            ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, CATEGORY, user);
            ReportDeskCommon.WriteDataToFile(blob, imagePath + node.Code + ".jpg", "BLOB_SECURITY_PASSWORD_PLACEHOLDER");

            StringBuilder sb = new StringBuilder();
            // The page background uses the system control color, converted to an HTML color
            // string.
            sb.Append(@"<DIV style=""background-color:" + ColorTranslator.ToHtml(SystemColors.Control) + @";text-align:center;vertical-align:middle;width:100%;height:100%;"" />" + "\r\n");
            sb.Append("<IMG src=\"Images/SessionBased/" + sessionID + "/" + node.Code + ".jpg\" alt=\"\" />\r\n");
            sb.Append(@"</DIV>" + "\r\n");
            return sb.ToString();
        }
        public override ReportDeskNode GetPortalTreeNode(NameValueCollection queryString, ReportDeskUser user, int index)
        {
            return Portal.PortalHelper.ResolveTreeNode(queryString, user, index);
        }
        public override string GetPortalNodeLink(ReportDeskNode node, ReportDeskUser user, NameValueCollection queryString)
        {
            return Portal.PortalHelper.GetNodeURL(node);
        }

        /// <summary>
        /// Only slides are linkable; an exception, such as one from a null node, yields false.
        /// </summary>
        public override bool GetPortalNodeLinkable(ReportDeskNode node, ReportDeskUser user)
        {
            try
            {
                switch (node.NodeType)
                {
                    case (int)PowerPointNodeTypes.PresenationFile:
                        return false;

                    case (int)PowerPointNodeTypes.PublishedSlide:
                        return true;

                    default:
                        return false;
                }
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Any other node type falls back to the base handler's image.
        /// </summary>
        public override string GetPortalNodeTreeImage(ReportDeskNode node, bool hasChildren, bool expanded)
        {
            switch (node.NodeType)
            {
                case (int)PowerPointNodeTypes.PresenationFile:
                    return "Images/DocumentBased/PowerPoint/PowerPoint.gif";
                
                case (int)PowerPointNodeTypes.PublishedSlide:
                    return "Images/DocumentBased/PowerPoint/PowerPointPublished.gif";

                default:
                    return base.GetPortalNodeTreeImage(node, hasChildren, expanded);
            }
        }

        /// <summary>
        /// Only nodes in the default document category qualify for upgrading.
        /// </summary>
        public override bool GetSupportsAutoUpgrade(ReportDeskNode node, ReportDeskUser user)
        {
            return node.Category == ReportDeskDefaultDocument.CATEGORY;
        }
        /// <summary>
        /// The old attributes are read before RemoveAllAttributes, and they fall back to the
        /// current user and ".ppt" when missing. The blob is moved to this category first so that
        /// it can still be fetched under the new category.
        /// </summary>
        public override void UpgradeDocumentHandler(ReportDeskNode node, ReportDeskUser user)
        {
            //Move The Blob From The Src To The Dest
            ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, node.Category, user);
            blob.Category = CATEGORY;
            ReportDeskData.UpdateBlob(blob, user);

            //Get Attributes
            string createdBy = user.UserName;
            string fileExt = FILEEXTENSIONS;

            try { createdBy = ReportDeskData.GetAttribute(node, "Created By", user).Value.ToString(); }
            catch (Exception) { }

            try { fileExt = ReportDeskData.GetAttribute(node, "Extension", user).Value.ToString(); }
            catch (Exception) { }

            //Change The Source To Our Type
            ReportDeskData.RemoveAllAttributes(node, user);    //Remove The Old
            ReportDeskData.ChangeCategory(node, CATEGORY, user);    //Change Cat
            // The new Code is taken from the title via HTMLProtect.
            node.Code = ReportDeskBaseDocument.HTMLProtect(node.Title); //Change The Code

            //Move Node To File Type
            node.NodeType = (int)PowerPointNodeTypes.PresenationFile;

            //Write New Node To DB
            ReportDeskData.UpdateNode(node, user);

            //Add The Attribute Created By
            ReportDeskData.AddAttribute(node, new ReportDeskAttribute(node, "Created By", "Created By", "", createdBy), user);
            // Re-adds the two attributes that were read before the wipe, so the creator and
            // extension survive the upgrade.
            ReportDeskData.AddAttribute(node, new ReportDeskAttribute(node, "Extension", "File Extension", "", fileExt), user);

        }

        #endregion
    }
}
