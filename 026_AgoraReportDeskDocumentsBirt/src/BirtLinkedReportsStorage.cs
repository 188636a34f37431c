/*
 * Keeps the list of reports that one BIRT report links to and moves it between three forms. It can
 * be built from a design buffer by scanning for reportName properties, or from a <Links> XML blob
 * that ToBlob writes and FromBlob reads back. CheckLinks refreshes the validity flags. Each <Link>
 * element is parsed and written by BirtLinkedReport, and this class only walks the root element.
 * Links built from a design buffer start with node 0, so CheckLinks marks them invalid unless
 * their node IDs are changed first.
 */
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Xml;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Documents.Birt.Forms;

namespace Agora.ReportDesk.Documents.Birt
{
    public class BirtLinkedReportsStorage
    {
        List<BirtLinkedReport> _linkedReports = new List<BirtLinkedReport>();

        /// <summary>
        /// Each &lt;Link&gt; start element is handed to BirtLinkedReport, which reads through its
        /// own end tag. The end tag at depth 0, the &lt;Links&gt; root, stops the loop.
        /// </summary>
        private BirtLinkedReportsStorage(XmlTextReader r)
        {
            // Clearing the resolver stops the parser from fetching external DTDs or entities.
            r.XmlResolver = null;

            while(r.Read())
            {
                switch(r.NodeType)
                {
                    case XmlNodeType.Element:

                        if(r.Name == "Link")
                        {
                            _linkedReports.Add(new BirtLinkedReport(r));
                        }

                        break;
                    case XmlNodeType.EndElement:

                        if(r.Depth == 0)
                            return;

                        break;
                }
            }
        }

        /// <summary>Construct a new linked reports storage object thru old style linking 
        /// via parameter storage</summary>
        public BirtLinkedReportsStorage(string buffer)
        {
            XmlTextReader r = new XmlTextReader(new StringReader(buffer));
            r.XmlResolver = null;
            string property = "";
            bool found;

            while(r.Read())
            {
                switch(r.NodeType)
                {
                    case XmlNodeType.Element:

                        // Reset on every start element, so only text directly inside a property
                        // element named reportName is taken.
                        property = "";

                        if(r.Name == "property" && r["name"] == "reportName")
                        {
                            property = "reportName";
                        }

                        break;

                    case XmlNodeType.Text:

                        if(property == "reportName")
                        {
                            found = false;

                            // The linear search keeps names unique: a report referenced twice in
                            // the design gives one link.
                            for(int z = 0; z < _linkedReports.Count; z++)
                            {
                                if(r.Value == _linkedReports[z].ReportName)
                                {
                                    found = true;
                                    break;
                                }
                            }

                            if(!found)
                            {
                                _linkedReports.Add(new BirtLinkedReport(r.Value));
                            }
                        }

                        break;
                }
            }
        }

        public int Count
        {
            get
            {
                return _linkedReports.Count;
            }
        }

        public BirtLinkedReport this[int index]
        {
            get
            {
                return _linkedReports[index];
            }
        }

        /// <summary>
        /// Every link is rechecked rather than stopping at the first failure, so all flags are
        /// current before the dialog opens. Returns true only when some link is invalid and the
        /// dialog closes with OK. Returns false when all links are valid, when the list is empty
        /// (no dialog is shown), or when the dialog is not confirmed.
        /// </summary>
        public bool CheckLinks(ReportDeskNode reportNode, ReportDeskUser user)
        {
            bool hasInvalid = false;

            for(int z = 0; z < _linkedReports.Count; z++)
            {
                _linkedReports[z].IsLinkValid = ReportDeskData.Exists(_linkedReports[z].LinkedNodeID, BirtDocumentHandler.Category, user, ReportDeskSecurity.SecurityModes.Read);

                if(!_linkedReports[z].IsLinkValid)
                    hasInvalid = true;
            }

            if(hasInvalid)
                return new frmLinkManagement(this, reportNode, user).ShowDialog() == System.Windows.Forms.DialogResult.OK;
            
            return false;
        }

        public void ToBlob(ReportDeskBlob blob)
        {
            MemoryStream memStream = new MemoryStream();
            XmlTextWriter w = new XmlTextWriter(memStream, System.Text.Encoding.Default);

            w.WriteStartElement("Links");

            for(int z = 0; z < _linkedReports.Count; z++)
            {
                _linkedReports[z].ToXML(w);
            }

            w.WriteFullEndElement();
            // Close flushes the writer's buffered output into the stream; ToArray still works on a
            // closed MemoryStream.
            w.Close();

            blob.SetBinaryData(ReportDeskBlob.MediaTypes.UncompressedBuffer, memStream.ToArray());
        }

        public static BirtLinkedReportsStorage FromBlob(ReportDeskBlob blob)
        {
            // The stored bytes are parsed by the private reader constructor, which reads up to the
            // root end tag.
            return new BirtLinkedReportsStorage(new XmlTextReader(new MemoryStream(blob.GetBinaryData("BLOB_SECURITY_PASSWORD_PLACEHOLDER"))));
        }
    }
}
