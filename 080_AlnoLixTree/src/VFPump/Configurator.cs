using System;
using System.Collections;
using System.IO;
using System.Xml;

namespace AlnoLix.Tree.VFPump
{
	/// <summary>
	/// Pumps a VisualFramework definition from its XML file into the repository: the
	/// framework with its name, menus and menu items, toolbars, tree nodes and status bar items,
	/// read through the loaders of this namespace. Icons named in the file are read from the
	/// media path.
	/// </summary>
	/// <remarks>
	/// The file: a root element holding "version" and "name" (one child per language), and the
	/// lists "menus" (vf-menu elements with id, description and name, holding vf-menu-item and
	/// vf-menu-item-seperator elements), "toolbars" (vf-toolbar elements with id, description
	/// and name), "tree" (vf-tree-node elements) and "statusbar" (vf-statusbar-item elements
	/// with a type).
	/// </remarks>
	public class Configurator
	{
		private readonly string mediaPath;
		private string version;

		public Configurator(string mediaPath)
		{
			this.mediaPath = mediaPath ?? string.Empty;
		}

		/// <summary>The folder of the icons the file names.</summary>
		public string MediaPath
		{
			get { return mediaPath; }
		}

		/// <summary>The version the last loaded file states.</summary>
		public string Version
		{
			get { return version; }
		}

		/// <summary>
		/// Loads the file into a new VisualFramework of the project and checks everything in.
		/// </summary>
		public VisualFramework Load(Project project, string fileName)
		{
			XmlDocument doc = new XmlDocument();
			doc.Load(fileName);
			return Load(project, doc);
		}

		public VisualFramework Load(Project project, XmlDocument doc)
		{
			XmlElement root = doc.DocumentElement;
			ProjectLoader projectLoader = new ProjectLoader(root.ChildNodes);
			version = projectLoader.Version;

			VisualFramework vf = project.VisualFrameworks.Add();
			vf.Name = FirstName(projectLoader.Names, root.LocalName);
			vf.IDProject = project.Identification();
			vf.Checkin(true);

			int menuId = 0;
			foreach (XmlNode menuNode in root.SelectNodes("menus/vf-menu"))
			{
				ToolBarLoader menuLoader = new ToolBarLoader(menuNode);
				VisualFrameworkMenu menu = vf.VisualFrameworkMenus.Add();
				menu.IDVisualFramework = vf.Identification();
				menu.Identifier = menuLoader.Id != 0 ? menuLoader.Id : ++menuId;
				menu.Description = menuLoader.Description;
				menu.Name = FirstName(menuLoader.Names, menuLoader.Name);
				menu.Checkin(true);

				int order = 0;
				foreach (XmlNode itemNode in menuNode.ChildNodes)
				{
					if (itemNode.NodeType != XmlNodeType.Element)
						continue;
					if (itemNode.LocalName != "vf-menu-item" && itemNode.LocalName != "vf-menu-item-seperator")
						continue;
					MenuItemLoader itemLoader = new MenuItemLoader(itemNode, this);
					VisualFrameworkMenuItem item = menu.VisualFrameworkMenuItems.Add();
					item.IDVisualFrameworkMenu = menu.Identification();
					item.IsSeparator = itemLoader.IsSeparator;
					item.Identifier = ++order;
					item.ChildOrder = new DoubleValue(order, false);
					item.Description = itemLoader.IsSeparator ? string.Empty : FirstName(itemLoader.Captions, itemLoader.Description);
					item.Checkin(true);
				}
			}

			int toolBarOrder = 0;
			foreach (XmlNode toolBarNode in root.SelectNodes("toolbars/vf-toolbar"))
			{
				ToolBarLoader toolBarLoader = new ToolBarLoader(toolBarNode);
				VisualFrameworkToolBar toolBar = vf.VisualFrameworkToolBars.Add();
				toolBar.IDVisualFramework = vf.Identification();
				toolBar.Name = toolBarLoader.Name;
				toolBar.ChildOrder = new DoubleValue(++toolBarOrder, false);
				toolBar.Checkin(true);
			}

			int nodeOrder = 0;
			foreach (XmlNode treeNode in root.SelectNodes("tree/vf-tree-node"))
			{
				TreeNodeLoader nodeLoader = new TreeNodeLoader(treeNode, this);
				VisualFrameworkTreeNode node = vf.VisualFrameworkTreeNodes.Add();
				node.IDVisualFramework = vf.Identification();
				node.Identifier = ++nodeOrder;
				node.ChildOrder = new DoubleValue(nodeOrder, false);
				node.Query = nodeLoader.Query;
				node.Checkin(true);
			}

			foreach (XmlNode statusNode in root.SelectNodes("statusbar/vf-statusbar-item"))
			{
				StatusBarItemLoader statusLoader = new StatusBarItemLoader(statusNode);
				VisualFrameworkStatusBarItem statusItem = vf.VisualFrameworkStatusBarItems.Add();
				statusItem.IDVisualFramework = vf.Identification();
				statusItem.Name = statusLoader.Type;
				statusItem.Checkin(true);
			}
			return vf;
		}

		/// <summary>The first caption of a language table, else the fallback.</summary>
		private static string FirstName(Hashtable names, string fallback)
		{
			if (names != null)
			{
				foreach (DictionaryEntry de in names)
					return de.Value as string;
			}
			return fallback;
		}
	}
}
