/*
 * Reads a version string and a table of name entries from a node list, matching element names
 * case-insensitively; Version stays "?.?.?.?" and Names stays null when their element is absent.
 */
using System;
using System.Collections;
using System.Xml;

using AlnoLix.Tools;

namespace AlnoLix.Tree.VFPump
{
    class ProjectLoader
    {
        private Hashtable names;
        string version = "?.?.?.?";

        public ProjectLoader(XmlNodeList nodes)
        {
            foreach (XmlNode n in nodes)
            {
                switch( n.LocalName.ToLower() )
                {
                case "version":
                    this.version = n.FirstChild.Value;
                    break;
                case "name":
                    this.names = new Hashtable();
                    foreach (XmlNode m in n.ChildNodes)
                    {
                        // Keys are the children's local names and values are their first child's
                        // value; a repeated key makes Hashtable.Add throw.
                        this.names.Add(m.LocalName, m.FirstChild.Value);
                    }
                    break;
                }
            }
        }

        public Hashtable Names
        {
            get
            {
                return this.names;
            }
        }

        public string Version
        {
            get
            {
                return this.version;
            }
        }
    }
}
