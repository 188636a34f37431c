/*
 * Holds one link from a report to another report node: the report name, the node ID and a validity
 * flag. It reads itself from a <Link> XML element with ReportName, NodeID and LinkValid children
 * and writes that same element back. BirtLinkedReportsStorage creates these objects and refreshes
 * the validity flag.
 */
using System.Xml;

namespace Agora.ReportDesk.Documents.Birt
{
    public class BirtLinkedReport
    {
        
        string _reportName;
        int _nodeID;
        bool _linkValid;

        /// <summary>
        /// Used for links known only by name, so the node ID is 0 and the link is invalid until it
        /// is checked or reassigned.
        /// </summary>
        public BirtLinkedReport(string reportName)
        {
            _reportName = reportName;
            _nodeID = 0;
            _linkValid = false;
        }

        /// <summary>
        /// Expects the reader to be on a &lt;Link&gt; start element and reads up to the end tag at
        /// the same depth, so the caller's next Read continues after this link. A child element
        /// that is missing or empty produces no Text node, so its field keeps its default: a null
        /// name, node 0, or not valid.
        /// </summary>
        internal BirtLinkedReport(XmlTextReader r)
        {
            int depth = r.Depth;
            // Name of the most recent start element, which decides where the next Text node goes.
            string property = "";

            while(r.Read())
            {
                switch(r.NodeType)
                {
                    case XmlNodeType.Element:

                        property = r.Name;
                        break;

                    case XmlNodeType.Text:

                        switch(property)
                        {
                            case "ReportName":
                                _reportName = r.Value;
                                break;

                            case "NodeID":
                                // int.Parse throws on a non-numeric node ID, and that aborts the
                                // whole storage load.
                                _nodeID = int.Parse(r.Value);
                                break;

                            case "LinkValid":
                                // Only the exact text Yes gives true; No or any other text gives
                                // false.
                                _linkValid = r.Value == "Yes" ? true : false;
                                break;
                        }

                        break;

                    case XmlNodeType.EndElement:

                        if(r.Depth == depth)
                            return;

                        break;
                }
            }
        }

        internal void ToXML(XmlTextWriter w)
        {
            // WriteFullEndElement always writes a real end tag, which the reader constructor needs
            // to find the end of the link by depth.
            w.WriteStartElement("Link");
           
                w.WriteStartElement("ReportName");
                    w.WriteString(_reportName);
                w.WriteFullEndElement();

                w.WriteStartElement("NodeID");
                    // The node ID is written as decimal text so that int.Parse can read it back.
                    w.WriteString(_nodeID + "");
                w.WriteFullEndElement();

                w.WriteStartElement("LinkValid");
                    w.WriteString(_linkValid ? "Yes" : "No");
                w.WriteFullEndElement();
           
            w.WriteFullEndElement();
        }

        public bool IsLinkValid
        {
            get
            {
                return _linkValid;
            }
            set
            {
                _linkValid = value;
            }
        }

        public int LinkedNodeID
        {
            get
            {
                return _nodeID;
            }
            set
            {
                _nodeID = value;
            }
        }

        public string ReportName
        {
            get
            {
                return _reportName;
            }
        }
    }
}
