/*
 * Reads one menu item or separator definition from an XML element and exposes the parsed captions,
 * actions, shortcuts and icons, plus an identifier made on first use.
 */
using System;
using System.Collections;
using System.Xml;

namespace AlnoLix.Tree.VFPump {
	internal class MenuItemLoader {
		Hashtable customIcons;
		Hashtable names;
		Hashtable shortcuts;
		bool separator;
		ArrayList actions;
		int iconProviderSubsystemId;
	    Configurator configurator;

		Guid guid = Guid.Empty;		
		string description = string.Empty;

		public MenuItemLoader(XmlNode node, Configurator configurator) {

		    this.configurator = configurator;
			iconProviderSubsystemId = 0;
			// Any other element name leaves every field at its default.
			switch(node.LocalName) {
				case "vf-menu-item":
					foreach(XmlAttribute att in node.Attributes)
						switch(att.LocalName) {
							case "iconprovider":
								// Convert.ToInt32 throws FormatException when the attribute value
								// is not numeric.
								iconProviderSubsystemId = Convert.ToInt32(node.Attributes[att.LocalName].Value);
								break;
							case "description":
								description = node.Attributes[att.LocalName].Value;
								break;
						}

					// Only the first name, actions and shortcut child is read, while all icon
					// children are passed on with the configurator's media path.
					names			= XmlHelper.GetNames(node.SelectNodes("name")[0]);
					actions			= XmlHelper.GetActions(node.SelectNodes("actions")[0]);
					shortcuts		= XmlHelper.GetShortcuts(node.SelectNodes("shortcut")[0]);
					customIcons		= XmlHelper.GetIcons(node.SelectNodes("icon"), this.configurator.MediaPath);
					break;
				case "vf-menu-item-seperator":
					// Separators leave names, actions, shortcuts and icons null, so HasShortcut
					// needs a vf-menu-item element.
					separator = true;
					break;
			}
		}

		public ArrayList Actions { get { return actions; } }
		public Hashtable CustomIcons { get { return customIcons; } }
		public int IconProviderSubsytemId { get { return iconProviderSubsystemId; } }

		public string Name { get { return UniqueId; } }
		public string UniqueId {
			get {
				// The Guid is created on first read and kept, so Name, UniqueId and ShortcutName
				// give one string per loader.
				if(guid == Guid.Empty)
					guid = Guid.NewGuid();
				return guid.ToString();
			}
		}
		public string ShortcutName { get { return UniqueId; } }
		public string Description { get { return description; } }

		public Hashtable Captions { get { return names; } }
		public Hashtable Shortcuts { get { return shortcuts; } }

		public bool IsSeparator { get { return separator; } }
		public bool HasShortcut { get { return shortcuts.Count > 0; } }
	}
}
