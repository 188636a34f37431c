using System;
using System.Xml;

namespace AlnoLix.Tree.VFPump
{
	/// <summary>
	/// One action of a menu item: the subsystem and the action number within it.
	/// </summary>
	internal class ActionLoader
	{
		private int subsystemId;
		private int actionId;
		private string name;

		public ActionLoader(XmlNode node)
		{
			name = node.LocalName;
			if (node.Attributes == null)
				return;
			foreach (XmlAttribute attr in node.Attributes)
			{
				switch (attr.LocalName)
				{
					case "subsystem":
						subsystemId = Convert.ToInt32(attr.Value);
						break;
					case "action":
						actionId = Convert.ToInt32(attr.Value);
						break;
				}
			}
		}

		public string Name { get { return name; } }
		public int SubsystemId { get { return subsystemId; } }
		public int ActionId { get { return actionId; } }
	}
}
