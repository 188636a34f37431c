using System.Linq;
using System.Xml;

namespace Torvodex.Dorveren.SsoProvider2
{
    /// <summary>
    /// Loader of the SSO provider's XML: the common loader, with child elements selected by index.
    /// </summary>
    public class XmlLoader : Torvodex.Common.Tools.Xml.XmlLoader
    {
        public XmlLoader(string xml)
            : base(xml, false)
        {
        }

        /// <summary>Selects the index-th child element of the current element.</summary>
        public bool SelectElement(int index)
        {
            XmlElement child = stack.Peek().ChildNodes.OfType<XmlElement>().ElementAtOrDefault(index);
            if (child == null) return false;
            stack.Push(child);
            return true;
        }

        public void UnSelectElement()
        {
            UnselectElement();
        }
    }
}
