/*
 * Loads XML without an external resolver and collects, depth-first in document order, every node
 * whose name matches any given name case-insensitively. A matched node is not searched further, so
 * a match nested inside a match is skipped. A name listed twice adds the node twice.
 */
using System.Collections.Generic;
using System.Xml;

namespace Torvodex.Reporting.Common
{
	public class XmlFinder
    {
		private readonly List<XmlNode> _resultNodes = new List<XmlNode>();

		public IEnumerable<XmlNode> Nodes { get { return _resultNodes; } }
		public XmlDocument Document { get { return _document; } }
		public string Xml { get { return _document.InnerXml; } }

		private readonly XmlDocument _document;
		public XmlFinder(string xml, string[] nodeNames)
		{
			_document = new XmlDocument();
			_document.XmlResolver = null;
			_document.LoadXml(xml);

			FindXmlNode(_document, nodeNames);
		}

		private void FindXmlNode(XmlNode parent, string[] nodeNames)
		{
			foreach (XmlNode node in parent.ChildNodes)
			{
				bool isNodeFound = false;
				foreach (string name in nodeNames)
				{
					if (string.Compare(name, node.Name, true) == 0)
					{
						_resultNodes.Add(node);
						isNodeFound = true;
					}
				}
				if(!isNodeFound && node.HasChildNodes)
					FindXmlNode(node, nodeNames);
			}
		}
	}
}
