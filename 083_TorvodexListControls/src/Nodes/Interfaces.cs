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
		/// <summary>The position among the siblings; setting it moves the node there.</summary>
		int Index { get; set; }
		/// <summary>The depth below the root; setting a smaller value moves the node out to that depth.</summary>
		int Level { get; set; }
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
	public interface INodeCollection : IEnumerable, IEnumerable<ITreeNode>
	{
		int Count { get; }
		ITreeNode this[int index] { get; }
	}

	/// <summary>A node of a list or tree document.</summary>
	public interface ITreeNode : INode, IEnumerable<ITreeNode>
	{
		string Text { get; set; }
		new ITreeNode Parent { get; }
		ITreeNode this[int index] { get; }
		object UserData { get; set; }
		/// <summary>The object that fills and answers for the node (e.g. a pane object).</summary>
		object Provider { get; set; }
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
		/// <summary>Moves the node (with its children) under newParent at the given index.</summary>
		void MoveNode(ITreeNode newParent, int index);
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
		FontStyle ItemFontStyle { get; set; }
		/// <summary>The items a Combo column offers, and the one chosen.</summary>
		void SetComboItems(int columnID, IEnumerable items);
		void SetComboSelectedItem(int columnID, object item);
		object GetComboSelectedItem(int columnID);
		/// <summary>Drops the error marks of the node.</summary>
		void RemoveErrors();
		/// <summary>The number of data columns of the node.</summary>
		int ColumnCount { get; }
		/// <summary>Checks or unchecks the check box of a CheckBox column.</summary>
		void SetCheckBoxCheck(int columnID, bool check);
		bool IsCheckBoxChecked(int columnID);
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
