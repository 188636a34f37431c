/*
 * Reads a toolbar definition from an XML node: the id and description attributes, matched without
 * regard to case, and the names from the first "name" child through XmlHelper.GetNames.
 */
using System;
using System.Xml;
using System.Collections;

namespace AlnoLix.Tree.VFPump
{
	/// <summary>
	/// class for simplified loading of EasyMenuToolBar from xml
	/// </summary>
	internal class ToolBarLoader
	{
		Hashtable names;
		int id = 0;
		string description = string.Empty;

		public ToolBarLoader(XmlNode node)
		{
			foreach(XmlAttribute attr in node.Attributes)
			{
				switch(attr.LocalName.ToLower())
				{
					case "id":
						// A non-numeric id throws from Convert.ToInt32; a missing id stays 0.
						id = Convert.ToInt32(node.Attributes[attr.LocalName].Value);
						break;
					case "description":
						description = node.Attributes[attr.LocalName].Value;
						break;
					default:
						break; // no special handling, if we miss a attribute
				}
			}
			names = XmlHelper.GetNames( node.SelectNodes("name")[0] );
		}

		public Hashtable Names
		{
			get { return names; }
		}
		public string Description
		{
			get { return description; }
		}
		public int Id
		{
			get { return id; }
		}
		public string Name
		{
			// Joins id and description with a dot, so id 3 and description "Edit" give "3.Edit".
			get { return Convert.ToString(id) + "." + description; }
		}
	}
}
