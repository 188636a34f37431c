/*
 * Holds the publishing choices: whether archiving is on, the archive name, the static output
 * format and a set of named parameters. SaveToBuffer writes them as one PublishOptions XML
 * element, and FromBuffer reads that text back. FromBuffer hands the Parameters subtree to
 * DecodeParameter, which reads up to the Parameters end tag before control returns to the outer
 * loop. Show gets the values from a dialog, and Default gives archiving off, an empty name and
 * HTML.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents.Birt.Forms;

namespace Agora.ReportDesk.Documents.Birt
{
    public class BirtPublishingOptions : Agora.ReportDesk.Documents.Publishing.ReportDeskPublishingOptions
    {
        Dictionary<string, string> _parameters = new Dictionary<string,string>();
        string _archiveName = "";
        private BirtStaticPublishFormat _staticFormat;
        private bool _isArchiveEnabled;

        /// <summary>
        /// A cancelled dialog is reported by throwing an exception with the translated cancel
        /// message, not by returning null. Callers must catch it to detect cancellation.
        /// </summary>
        public static BirtPublishingOptions Show(string lastPublishBuffer, ReportDeskNode node, ReportDeskUser user, BirtDocumentHandler doc)
        {
            frmPublishOptions frm = new frmPublishOptions(lastPublishBuffer, node, user, doc);
            if (frm.ShowDialog() == DialogResult.Cancel)
                throw new Exception(doc.FireRequestEngineTranslation("@PUBLISH_CANCEL").TranslatedValue);
            return frm.Options;
        }

        /// <summary>
        /// Each read builds a new instance, so callers can change the result without affecting
        /// later reads.
        /// </summary>
        public static BirtPublishingOptions Default
        {
            get
            {
                BirtPublishingOptions options = new BirtPublishingOptions();
                options.IsArchiveEnabled = false;
                options.ArchiveName = "";
                options._staticFormat = BirtStaticPublishFormat.HTML;
                return options;
            }
        }

        public string ArchiveName
        {
            get { return _archiveName; }
            set { _archiveName = value; }
        }

        public bool IsArchiveEnabled
        {
            get { return _isArchiveEnabled; }
            set { _isArchiveEnabled = value; }
        }

        public BirtStaticPublishFormat StaticFormat
        {
            get { return _staticFormat; }
            set { _staticFormat = value; }
        }

        /// <summary>
        /// There is no setter, so callers and DecodeParameter fill this same dictionary in place.
        /// </summary>
        public Dictionary<string, string> Parameters
        {
            get { return _parameters; }
        }

        public static BirtPublishingOptions FromBuffer(string buffer)
        {
            BirtPublishingOptions options = new BirtPublishingOptions();
            XmlTextReader r = new XmlTextReader(new StringReader(buffer));
            // With no resolver and DTDs ignored, the reader fetches no external resources while
            // parsing.
            r.XmlResolver = null;
            r.DtdProcessing = DtdProcessing.Ignore;
            // Text nodes are matched to the most recent start tag. An empty element such as
            // <ArchiveName></ArchiveName> yields no text node, so its property keeps the
            // constructor default.
            string lastElementName = "";
            while (r.Read())
            {
                switch (r.NodeType)
                {
                    case XmlNodeType.Element:
                        lastElementName = r.Name;
                        if (lastElementName == "Parameters")
                        {
                            DecodeParameter(r, options);
                        }
                        break;

                    // Only the exact text "Yes" turns archiving on. A StaticFormat value that is
                    // not an integer makes int.Parse throw.
                    case XmlNodeType.Text:
                        if (lastElementName == "IsArchiveEnabled")
                        {
                            options.IsArchiveEnabled = r.Value == "Yes";
                        }
                        else if (lastElementName == "ArchiveName")
                            options.ArchiveName = r.Value;
                        else if (lastElementName == "StaticFormat")
                            options.StaticFormat = (BirtStaticPublishFormat)int.Parse(r.Value);
                        break;

                    case XmlNodeType.EndElement:
                        // Depth 0 is the closing PublishOptions tag, so reading stops there and
                        // ignores anything after it. If the text ends first, the loop exits and
                        // the options read so far are returned.
                        if (r.Depth == 0)
                        {
                            r.Close();
                            return options;
                        }
                        break;
                }
            }
            return options;
        }

        private static void DecodeParameter(XmlTextReader r, BirtPublishingOptions options)
        {
            // This is the depth of the Parameters start tag, which matches its end tag. Stopping
            // there leaves the reader on </Parameters> for FromBuffer to continue from.
            int parameterDepth = r.Depth;
            string lastElementName = "";
            string key = "";
            while (r.Read())
            {
                switch (r.NodeType)
                {
                    case XmlNodeType.Element:
                        lastElementName = r.Name;
                        // The key is taken from the Key attribute of the latest start tag. It is
                        // null if that attribute is absent.
                        key = r["Key"];
                        break;

                    case XmlNodeType.Text:
                        if (lastElementName == "Parameter")
                        {
                            // Dictionary.Add throws on a duplicate or null key. A parameter with
                            // an empty value produces no text node, so it is never added.
                            options.Parameters.Add(key, r.Value);
                        }
                        break;

                    case XmlNodeType.EndElement:
                        if (r.Depth == parameterDepth)
                            return;
                        break;
                }
            }
        }

        public BirtPublishingOptions()
            : base(null)
        {

        }

        public override string SaveToBuffer()
        {
            StringBuilder sb = new StringBuilder();
            // No formatting is set, so the whole buffer is written without indentation.
            XmlTextWriter w = new XmlTextWriter(new StringWriter(sb));
            w.WriteStartElement("PublishOptions");

            w.WriteStartElement("IsArchiveEnabled");
            w.WriteString(this._isArchiveEnabled ? "Yes" : "No");
            w.WriteFullEndElement();

            w.WriteStartElement("ArchiveName");
            w.WriteString(this._archiveName);
            w.WriteFullEndElement();

            w.WriteStartElement("StaticFormat");
            // The format is stored as its number, so PDF is written as "1" and parsed back by
            // FromBuffer.
            w.WriteString("" + ((int)this._staticFormat));
            w.WriteFullEndElement();

            w.WriteStartElement("Parameters");
            // Count is written for information only; FromBuffer does not read it back.
            w.WriteAttributeString("Count", _parameters.Count.ToString());
            foreach (KeyValuePair<string, string> pair in _parameters)
            {
                w.WriteStartElement("Parameter");
                w.WriteAttributeString("Key", pair.Key);
                w.WriteString(pair.Value);
                w.WriteFullEndElement();
            }
            w.WriteFullEndElement();

            w.WriteFullEndElement();
            // Closing the writer flushes it into the StringBuilder before the text is read out.
            w.Close();
            return sb.ToString();
        }

        #region Nested type: BirtStaticPublishFormat

        /// <summary>
        /// Saved buffers hold these numbers, so changing them would change how existing buffers are
        /// read.
        /// </summary>
        public enum BirtStaticPublishFormat
        {
            HTML = 0,
            PDF = 1,
        }
        #endregion
    }

    
}
