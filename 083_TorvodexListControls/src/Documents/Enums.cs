// Enumerations of the list-control library that the library's own files use.
using System;

namespace Torvodex.ListControls
{
	/// <summary>Where a document keeps its node data.</summary>
	public enum DocDataMode { Internal, External, Citation, Sender }

	/// <summary>Sorting order of a document.</summary>
	public enum SortOrder { None, Ascending, Descending, Ascend = Ascending }

	/// <summary>How a view uses its document.</summary>
	public enum DocViewRelation { ViewIsPrimary, ViewIsRegistered, DocIsShared }

	/// <summary>Editing operations allowed in the views of a tree document.</summary>
	[Flags]
	public enum EditMode
	{
		None = 0,
		NodeEdit = 0x1,
		ColumnEdit = 0x2,
		NodeAdd = 0x4,
		NodeDelete = 0x8,
		AddExternal = 0x10,
		AddAsChild = 0x20,
		AddParentInherit = 0x40,
		AddAndEdit = 0x80,
		NodeDragIn = 0x100,
		NodeDragOut = 0x200,
		NodeMove = 0x400,
		NodeCopyAndMove = 0x800,
		ContinueEditWhenInvalidate = 0x1000,
		/// <summary>Labels (node texts) and columns may be edited.</summary>
		CanEditLabelExt = NodeEdit | ColumnEdit,
		/// <summary>Sub-controls (combo boxes, check boxes) of the columns can be used.</summary>
		Subcontrol = 0x2000,
		Add = NodeAdd,
		Edit = NodeEdit | ColumnEdit,
		Delete = NodeDelete,
		Node_Reorder = NodeMove,
		/// <summary>Every kind of edit.</summary>
		Full = NodeEdit | ColumnEdit | NodeAdd | NodeDelete | NodeDragIn | NodeDragOut | NodeMove | NodeCopyAndMove
	}

	/// <summary>Kind of a data column cell.</summary>
	public enum ColumnType { None, Text, Label, Edit, H_Edit, Button, CheckBox, Combo, ComboBox, ColorSelector, NumericUpDown, DateTimeSelector, BrowseButton }

	/// <summary>State bits of a tree node.</summary>
	[Flags]
	public enum NodeStateBits
	{
		bitNone = 0,
		bitParent = 0x1,
		bitVisible = 0x2,
		bitOpen = 0x4,
		bitSelected = 0x8,
		bitActive = 0x10,
		bitEnabled = 0x20,
		bitSelectable = 0x40,
		bitChecked = 0x80
	}

	/// <summary>Area of a row hit by the mouse.</summary>
	public enum ClickArea { None, Expand, CheckBox, Icon, NodeText }

	/// <summary>Which grid lines a view draws.</summary>
	public enum RowLinesMode { None, Node, Columns, Full }

	/// <summary>Scroll direction.</summary>
	public enum ScrollDirection { Up = -1, Down = 1 }

	/// <summary>Expand glyph.</summary>
	public enum PlusMinus { Plus, Minus }

	/// <summary>State of a node check box.</summary>
	public enum CheckboxState { Unchecked, Checked, SemiChecked }
}
