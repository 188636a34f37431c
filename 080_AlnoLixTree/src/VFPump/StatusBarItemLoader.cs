/*
 * Reads the value of the node's "type" attribute once, at construction, and exposes it read-only
 * through Type; all other attributes are ignored.
 */
using System;
using System.Xml;

namespace AlnoLix.Tree.VFPump
{
    internal class StatusBarItemLoader
    {
        private const string TYPE = "type";

        #region Properties

        private string type;

        public string Type
        {
            get { return type; }
        }

        #endregion

        public StatusBarItemLoader(XmlNode node)
        {
            foreach (XmlAttribute attribute in node.Attributes)
            {
                // When no attribute is named type, Type stays null.
                switch (attribute.LocalName)
                {
                    case TYPE:
                        type = node.Attributes[TYPE].Value;
                        break;
                }
            }
        }
    }
}
