// Node model of the list controls: the interfaces the documents, the views and their callers use.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Torvodex.ListControls
{
	/// <summary>A node of a document hierarchy.</summary>
	public interface INode
	{
		int ID { get; set; }
		int Index { get; }
		int Level { get; }
		INode Parent { get; }
		int ChildCount { get; }
		bool Visible { get; set; }
		INode GetNextNode(bool visibleOnly, bool deep);
		INodeCollection GetChilds(bool deep);
		INodeCollection GetChilds(int level);
		INodeCollection GetChilds(bool deep, int from, int to);
		void ExpandChildren(int level);
	}

	/// <summary>A collection of nodes.</summary>
	public interface INodeCollection : IEnumerable
	{
		int Count { get; }
	}

	/// <summary>A node of a list or tree document.</summary>
	public interface ITreeNode : INode
	{
		string Text { get; set; }
		new ITreeNode Parent { get; }
		ITreeNode this[int index] { get; }
		object UserData { get; set; }
		bool Opened { get; set; }
		bool Selected { get; set; }
		bool Active { get; set; }
		bool Disabled { get; set; }
		bool IsParent { get; set; }
		CheckboxState CheckState { get; set; }
		bool HasCheckBox { get; set; }
		bool CheckBoxDisabled { get; set; }
		int StandardIcon { get; set; }
		int OpenedIcon { get; set; }
		int HighlightIcon { get; set; }
		int OpenedHighlightIcon { get; set; }
		string ToolTip { get; set; }
		ITreeNode AddChild(string text, bool isParent, int icon, object userData);
		ITreeNode AddChild(TreeItem item, int level);
		void RemoveChilds(bool notify);
		void Remove();
		void CollapseChildren();
	}

	/// <summary>A node with data columns.</summary>
	public interface ITreeNodeExt : ITreeNode
	{
		ITreeNodeExt AddChild(string text, string[] columnTexts, bool isParent, int icon, object userData);
		string GetColumnText(int columnID);
		void SetColumnText(int columnID, string text);
		string[] GetColumnsText();
		void SetColumnsText(string[] texts);
		void SetColumnInheritation(bool inherit);
		void SetColumnInheritation(int columnID, bool inherit);
	}

	/// <summary>A node with data columns that can hold sub-controls and errors.</summary>
	public interface ITreeNodeExt2 : ITreeNodeExt
	{
		ITreeNodeExt2 AddChild(string text, string[] columnTexts, ColumnType[] types, bool isParent, int icon, object userData);
		IList<int> SelectedColumns { get; }
		Color ItemColor { get; set; }
		ColumnType GetColumnType(int columnID);
		void SetColumnType(int columnID, ColumnType type);
	}

	/// <summary>A collection of tree nodes, e.g. the selection of a document.</summary>
	public interface ITreeNodeCollection : INodeCollection, IEnumerable<ITreeNode>
	{
		ITreeNode this[int index] { get; }
		ITreeNode ActiveNode { get; }
		bool Selected { set; }
		bool Contains(ITreeNode node);
	}

	/// <summary>Data column header node of a list view.</summary>
	public interface IColumnNode : INode
	{
		string Text { get; set; }
		string HeaderText { get; set; }
		int Width { get; set; }
		bool IsSortable { get; set; }
		bool IsSizable { get; set; }
		bool IsSelectable { get; set; }
		bool ReadOnly { get; set; }
		bool Active { get; set; }
		HorizontalAlignment ItemAlignment { get; set; }
	}

	/// <summary>Typed access to the user data of a node.</summary>
	public static class TreeNodeDataExtensions
	{
		public static T Data<T>(this ITreeNode node)
		{
			return node == null ? default(T) : (T)node.UserData;
		}
	}
}
