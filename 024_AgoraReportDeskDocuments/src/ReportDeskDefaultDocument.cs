/*
 * Fallback handler for files that no registered handler claims. The file's bytes live in a blob,
 * and the node's Extension attribute drives the icon and the file dialog filters. Launching,
 * saving and updating all read or rewrite that blob.
 */
using System;
using System.IO;
using System.Drawing;

using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents;

namespace Agora.ReportDesk.Documents
{
    public sealed class ReportDeskDefaultDocument : ReportDeskBaseDocument
    {
        /// <summary>
        /// The category is fixed at 100001, one above ReportDeskFolder.CATEGORY.
        /// </summary>
        public const int CATEGORY = 100001;
        /// <summary>
        /// ".*" is the pattern the registry treats as matching every extension.
        /// </summary>
        private const string FILETYPES = ".*";

        public ReportDeskDefaultDocument() : base(CATEGORY, FILETYPES) { }

        /// <summary>
        /// Uses the stored extension as the key; if the attribute lookup or the cast fails, it
        /// falls back to "_" plus the category, giving "_100001".
        /// </summary>
        public override string GetIconStoreKey(ReportDeskNode node, ReportDeskUser user)
        {
            try
            {
                return (String)ReportDeskData.GetAttribute(node, ExtensionKey, user).Value;
            }
            catch (Exception)
            {
                return "_" + Category.ToString();
            }
        }

        public override bool GetIsLaunchable(ReportDeskNode node, ReportDeskUser user) { return true; }
        public override byte[] GetLaunchableFile(ReportDeskNode node, ReportDeskUser user)
        {
            // Fetches the node's blob and returns the bytes stored under the same key that
            // SaveFileHere writes out.
            ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, node.Category, user);
            return blob.GetBinaryData("<BLOB_KEY_PLACEHOLDER>");
        }

        public override bool GetIsSaveable(ReportDeskNode node, ReportDeskUser user) { return true; }
        /// <summary>
        /// Puts a filter for the stored extension ahead of All Files. For example, an attribute
        /// value "pdf" is prefixed to ".pdf" and yields "Found Extension (*.pdf)|*.pdf|All Files
        /// (*.*)|*.*". Any failure reading the attribute leaves only the All Files filter.
        /// </summary>
        public override string GetSaveableFilters(ReportDeskNode node, ReportDeskUser user)
        {
            string returnFilters = "All Files (*.*)|*.*";
            try
            {
                string extension = (String)ReportDeskData.GetAttribute(node, ExtensionKey, user).Value;
                if (!extension.StartsWith(".")) extension = "." + extension;

                returnFilters = "Found Extension (*" + extension + ")|*" + extension + "|" + returnFilters;
            }
            catch (Exception)
            {
            }
            return returnFilters;
        }
        public override void SaveFileHere(string filename, ReportDeskNode node, ReportDeskUser user)
        {
            ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, node.Category, user);
            ReportDeskCommon.WriteDataToFile(blob, filename, "<BLOB_KEY_PLACEHOLDER>");
        }

        public override bool GetIsUpdateable(ReportDeskNode node, ReportDeskUser user) { return true; }
        /// <summary>
        /// Works like GetSaveableFilters, except that when the extension is found the All Files
        /// pair is dropped, so only "Found Extension (*.pdf)|*.pdf" is offered.
        /// </summary>
        public override string GetUpdateableFilters(ReportDeskNode node, ReportDeskUser user)
        {
            string returnFilters = "All Files (*.*)|*.*";
            try
            {
                string extension = (String)ReportDeskData.GetAttribute(node, ExtensionKey, user).Value;
                if (!extension.StartsWith(".")) extension = "." + extension;

                returnFilters = "Found Extension (*" + extension + ")|*" + extension;
            }
            catch (Exception)
            {
            }
            return returnFilters;
        }
        public override void UpdateWithFile(string filename, ReportDeskNode node, ReportDeskUser user)
        {
            // Replaces the blob contents with the new file, read as uncompressed bytes, and then
            // persists that same blob; node fields such as Title are left unchanged.
            ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, node.Category, user);
            blob.SetBinaryData(ReportDeskBlob.MediaTypes.UncompressedFile, ReportDeskCommon.GetBinaryData(filename));
            ReportDeskData.UpdateBlob(blob, user);
        }

        public override Icon GetIcon(ReportDeskNode node, ReportDeskUser user)
        {
            // Asks the shell for the small icon of the stored extension; any failure, including a
            // missing attribute, surfaces as a single "Unknown File Type" exception.
            try
            {
                return IconHandler.IconFromExtensionShell((String)ReportDeskData.GetAttribute(node, ExtensionKey, user).Value, IconSize.Small);
            }
            catch (Exception)
            {
                throw new Exception("Unknown File Type");
            }
        }

        public override ReportDeskNode AddFile(string filename, int parentNodeID, ReportDeskUser user)
        {
            // Stores the file under this category and parent, then sets the names from the path
            // and saves the node again. For example, "C:\Reports\Sales.xlsx" gives Title
            // "Sales.xlsx" and Code "Sales".
            ReportDeskNode node = ReportDeskData.AddFile(Category, parentNodeID, 0, 0, filename, ReportDeskBlob.MediaTypes.UncompressedFile, user);
            node.Title = System.IO.Path.GetFileName(filename);
            node.Code = System.IO.Path.GetFileNameWithoutExtension(filename);
            ReportDeskData.UpdateNode(node, user);
            return node;
        }

        public override bool GetIsPrimaryItem(ReportDeskNode node, ReportDeskUser user)
        {
            return true;
        }
    }
}
