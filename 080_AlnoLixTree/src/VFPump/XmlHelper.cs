/*
 * Reads configuration nodes into lookup tables: icon files keyed by their type attribute,
 * child-element text keyed by element name, and one ActionLoader per action child node.
 */
using System.Collections;
using System.Drawing;
using System.IO;
using System.Xml;

namespace AlnoLix.Tree.VFPump
{
	internal class XmlHelper
	{
		public static Hashtable GetIcons(XmlNodeList icons, string path) 
		{
			Hashtable result = null;
			// A null or empty list yields null rather than an empty table, and a repeated type
			// attribute makes Hashtable.Add throw.
			if (icons != null && icons.Count > 0)
			{
				result = new Hashtable();
				string name;
				string type;
				Icon icn;
				foreach (XmlNode node in icons) 
				{
					name = node.Attributes["name"].Value;
					type = node.Attributes["type"].Value;
					// The icon file name is resolved against the given directory.
					icn = new Icon(Path.Combine(path,name));
					result.Add(type,icn);
				}
			}
			return result;
		}

		public static Hashtable GetNames(XmlNode nameParent) 
		{
			Hashtable result = new Hashtable();
			foreach (XmlNode node in nameParent.ChildNodes)
			{
				result.Add(node.LocalName,node.FirstChild.Value);
			}
			return result;
		}

		public static ArrayList GetActions(XmlNode actionNode) 
		{
			ArrayList result = new ArrayList();

			foreach (XmlNode node in actionNode.ChildNodes) 
			{
				result.Add(new ActionLoader(node));
			}

			return result;
		}

		public static Hashtable GetShortcuts(XmlNode shortcutNode) 
		{
			Hashtable result = new Hashtable();
			// A missing shortcut node yields an empty table.
			if (shortcutNode != null)
			{
				foreach (XmlNode node in shortcutNode.ChildNodes)
					result.Add(node.LocalName,node.FirstChild.Value);
			}
			return result;
		}
	}
}
