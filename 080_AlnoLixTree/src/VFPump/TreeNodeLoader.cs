/*
 * Reads the settings of one tree node from an XML element. For a vf-tree-node element it takes the
 * action, subsystem, icon provider and context menu ids and the query from attributes. Captions
 * come from the first name child, and icons from the icon children resolved against the
 * configurator's media path. Any other element leaves every field at its default: zero ids, an
 * empty query and null tables.
 */
using System;
using System.Xml;
using System.Collections;
using AlnoLix.Tools;

namespace AlnoLix.Tree.VFPump
{
	internal class TreeNodeLoader
	{
		private string query;
		private int contextMenuId;
		private int subsystemId;
		private int iconProviderSubsystemId;
		private int actionId;
		private Hashtable names;
		private Configurator configurator;
		private Hashtable customIcons;
		
		public TreeNodeLoader(XmlNode node, Configurator configurator)
		{
			this.configurator = configurator;
			query = string.Empty;

			switch(node.LocalName)
			{
				case "vf-tree-node":
				{
					// Attributes are matched by local name, so prefixes are ignored and unknown
					// attributes are skipped; Convert.ToInt32 throws on any numeric value that is
					// not an integer.
					foreach(XmlAttribute attr in node.Attributes)
					{
						switch(attr.LocalName)
						{
							case "action":
							{
								actionId = Convert.ToInt32(node.Attributes[attr.LocalName].Value);
								break;
							}
							case "subsystem":
							{
								subsystemId = Convert.ToInt32(node.Attributes[attr.LocalName].Value);
								break;
							}
							case "iconprovider":
							{
								iconProviderSubsystemId = Convert.ToInt32(node.Attributes[attr.LocalName].Value);
								break;
							}
							case "contextmenu":
							{
								contextMenuId = Convert.ToInt32(node.Attributes[attr.LocalName].Value);
								break;
							}
							case "query":
							{
								query = node.Attributes[attr.LocalName].Value;
								break;
							}
						}
					}

					names = XmlHelper.GetNames(node.SelectNodes("name")[0]);
					
					customIcons = XmlHelper.GetIcons(node.SelectNodes("icon"), this.configurator.MediaPath);
					
					break;
				}
			}
		}

		public int SubsystemId
		{
			get
			{
				return subsystemId;
			}
		}

		public Hashtable CustomIcons
		{
			get
			{
				return customIcons;
			}
		}

		public int IconProviderSubsystemId
		{
			get
			{
				return iconProviderSubsystemId;
			}
		}

		public int ActionId
		{
			get
			{
				return actionId;
			}
		}

		public Hashtable Captions
		{
			get
			{
				return names;
			}
		}

		public string Name
		{
			get
			{
				// Built from the two ids, e.g. subsystem 3 and action 12 give "VFTNN3.12".
				return "VFTNN" + subsystemId.ToString() + "." + actionId.ToString();
			}
		}

		public int ContextMenuId
		{
			get
			{
				return contextMenuId;
			}
		}

		public string Query
		{
			get
			{
				return query;
			}
		}
	}
}
