// Node model of the list controls: the item descriptions of AddNodesStructure and the items that carry
// them into the nodes.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Torvodex.ListControls
{
	/// <summary>Data of a node to be added.</summary>
	public interface ITreeItemData
	{
		string Text { get; set; }
	}

	/// <summary>One entry of a flat, depth-first node list.</summary>
	public class TreeItemData : ITreeItemData
	{
		string ITreeItemData.Text { get { return Text; } set { Text = value; } }

		public string Text;
		public int Level;
		public int Id = -1;
		public bool IsParent;
		public int Icon = -1;
		public object UserData;
	}

	/// <summary>An entry with data columns.</summary>
	public class TreeItemDataExt : TreeItemData
	{
		public string[] ColumnTexts;
		public bool[] ColumnInheritation;
	}

	/// <summary>An entry with data columns and shared sub-controls (-1 = plain text).</summary>
	public class TreeItemDataExt2 : TreeItemDataExt
	{
		public int[] SubControlIDs;
	}

	/// <summary>Carries an entry into the node created for it; later changes go to that node.</summary>
	public class TreeItem
	{
		private readonly TreeItemData _data;

		public TreeItem(TreeItemData data)
		{
			_data = data;
		}

		protected TreeNode Node { get; private set; }

		internal virtual void Apply(TreeNode node)
		{
			Node = node;
			node.Text = _data.Text;
			node.IsParent = _data.IsParent;
			node.StandardIcon = _data.Icon;
			node.UserData = _data.UserData;
		}
	}

	/// <summary>An item with data columns.</summary>
	public class TreeItemExt : TreeItem
	{
		public TreeItemExt(TreeItemDataExt data, int columnCount)
			: base(data)
		{ }

		public void SetColumnText(int columnID, string text)
		{
			((TreeNodeExt)Node).SetColumnText(columnID, text);
		}
	}

	/// <summary>An item with data columns and sub-controls.</summary>
	public class TreeItemExt2 : TreeItemExt
	{
		public TreeItemExt2(TreeItemDataExt2 data, int columnCount)
			: base(data, columnCount)
		{ }

		public void SetColumnType(int columnID, ColumnType type)
		{
			((TreeNodeExt2)Node).SetColumnType(columnID, type);
		}

		public void SetSubControl(int columnID, SubControlData data)
		{
			((TreeNodeExt2)Node).SetSubControl(columnID, data);
		}
	}

	/// <summary>A sub-control attached to a node column (external data mode).</summary>
	public interface ISubControl
	{
		ISubControlData GetSubControl(ITreeNode node, int columnID);
	}

	/// <summary>Description of a sub-control of a data column.</summary>
	public interface ISubControlData
	{
		int ID { get; }
		ColumnType Type { get; }
	}

	/// <summary>The shared sub-controls of a tree document.</summary>
	public interface ISubControlCollection
	{
		IEnumerator GetEnumerator();
		int Count { get; }
		ISubControlData this[int id] { get; }
		ISubControlData AddSubControl(ColumnType type);
		ISubControlData AddSubControl(ColumnType type, ICollection items);
		ISubControlData AddSubControl(decimal minimum, decimal maximum, decimal step);
		ISubControlData AddSubControl(DateTime start, DateTime end, DateTimePickerFormat format);
		ISubControlData AddSubControl(int id, ColumnType type);
		ISubControlData AddSubControl(int id, ColumnType type, ICollection items);
		ISubControlData AddSubControl(int id, decimal minimum, decimal maximum, decimal step);
		ISubControlData AddSubControl(int id, DateTime start, DateTime end, DateTimePickerFormat format);
		void RemoveSubControl(int id);
		void RemoveAll();
	}

	/// <summary>Extra settings of a sub-control kind.</summary>
	public class ExtraControlData
	{
		public virtual ExtraControlData Clone(ExtraControlData clone)
		{
			return clone ?? new ExtraControlData();
		}
	}

	/// <summary>A shared sub-control: combo/colour items, numeric range or date range.</summary>
	public class SubControlData : ISubControlData
	{
		private readonly ArrayList _items = new ArrayList();

		public SubControlData(int id, ColumnType type)
		{
			ID = id;
			Type = type;
			NumericMaximum = 100;
			NumericStep = 1;
			DateTimeStart = DateTimePicker.MinimumDateTime;
			DateTimeEnd = DateTimePicker.MaximumDateTime;
			DateTimeFormat = DateTimePickerFormat.Short;
		}

		public int ID { get; private set; }
		public ColumnType Type { get; private set; }
		public ICollection Items { get { return _items; } }
		public decimal NumericMinimum { get; set; }
		public decimal NumericMaximum { get; set; }
		public decimal NumericStep { get; set; }
		public DateTime DateTimeStart { get; set; }
		public DateTime DateTimeEnd { get; set; }
		public DateTimePickerFormat DateTimeFormat { get; set; }

		public void SetItems(ICollection items)
		{
			_items.Clear();
			_items.AddRange(items);
		}
	}
}
