using System;

namespace Torvodex.Reporting.Panes.UtilityPane
{
	/// <summary>An object of the utility pane (report objects and their attributes).</summary>
	public abstract class UtilityPaneObjectBase : PaneObjectBase
	{
		protected UtilityPaneObjectBase(PaneObjectBase parentPaneObject)
			: base(parentPaneObject)
		{
		}
	}

	/// <summary>An attribute (column) of a report object's list: built in, or a column of the list.</summary>
	internal sealed class Attribute : UtilityPaneObjectBase
	{
		public enum AttributeType
		{
			BuildIn,
			Custom
		}

		private readonly int index;
		private readonly string key;
		private string name;

		public Attribute(PaneObjectBase parentPaneObject, int index, string name, string key, AttributeType type)
			: base(parentPaneObject)
		{
			this.index = index;
			this.name = name;
			this.key = key;
		}

		/// <summary>The attribute's key: the built-in property or the column it reads.</summary>
		public override object Object
		{
			get { return this.key; }
		}

		public override string Name
		{
			get { return this.name; }
		}

		protected override bool HasChildren
		{
			get { return false; }
		}

		public void ChangeName(string newName)
		{
			this.name = newName;
			if (this.m_treeNode != null)
				this.m_treeNode.Text = newName;
		}

		/// <summary>Attributes keep the order of the list's columns.</summary>
		public override int CompareTo(PaneObjectBase paneObjectBase)
		{
			Attribute other = paneObjectBase as Attribute;
			if (other == null)
				throw new NotImplementedException();
			return this.index.CompareTo(other.index);
		}
	}
}
