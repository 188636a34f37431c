// The list views on ListViewBase: the multi-column list view (ListViewBox), the tree view with editable
// columns (ListViewTree), the drop-down view (ListViewCombo) and the form that holds its pop-up list.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Torvodex.ListControls
{
	/// <summary>A column of a multi-column view; the root column holds the data columns as children.</summary>
	public class ColumnNode : Node, IColumnNode
	{
		private readonly ListViewBox _view;

		internal ColumnNode(ListViewBox view, int id, string text, int width)
		{
			_view = view;
			ID = id;
			HeaderText = text;
			Width = width;
			IsSizable = true;
		}

		public string Text
		{
			get { return HeaderText; }
			set { HeaderText = value; }
		}

		public string HeaderText { get; set; }
		public int Width { get; set; }
		public bool IsSortable { get; set; }
		public bool IsSizable { get; set; }
		public bool ReadOnly { get; set; }
		public bool Active { get; set; }
		public HorizontalAlignment ItemAlignment { get; set; }

		/// <summary>The column of the given id (0 = the node text column).</summary>
		public IColumnNode this[int id]
		{
			get { return id == ID ? this : ChildList.Cast<ColumnNode>().FirstOrDefault(c => c.ID == id); }
		}

		/// <summary>Adds a data column to the view and to its document.</summary>
		public IColumnNode AddColumn(int id, string text, int width)
		{
			ListDocBox doc = _view.Document as ListDocBox;
			if (doc != null && !doc.ColumnIDs.Contains(id))
				id = doc.AddDataColumn(id);
			// A column the view already shows for this data column takes the new header and width.
			ColumnNode column = ChildList.Cast<ColumnNode>().FirstOrDefault(c => c.ID == id);
			if (column != null)
			{
				column.HeaderText = text;
				column.Width = width;
				_view.Invalidate();
				return column;
			}
			column = new ColumnNode(_view, id, text, width);
			InsertChild(column, -1);
			_view.Invalidate();
			return column;
		}
	}

	/// <summary>Multi-column list view on a ListDocBox.</summary>
	public class ListViewBox : ListViewBase
	{
		private readonly ColumnNode _rootColumn;

		public ListViewBox()
			: this(null)
		{ }

		public ListViewBox(ListDocBox document)
			: base(document)
		{
			_rootColumn = new ColumnNode(this, 0, string.Empty, 150);
			// The data columns that the document already holds get a column each.
			if (document != null)
				foreach (int id in document.ColumnIDs)
					_rootColumn.AddColumn(id, string.Empty, 100);
		}

		/// <summary>The node text column; its children are the data columns.</summary>
		[Browsable(false)]
		public ColumnNode RootColumn { get { return _rootColumn; } }

		[Browsable(false)]
		public int RootColumnID { get { return _rootColumn.ID; } }

		/// <summary>Same as RootColumn.</summary>
		[Browsable(false)]
		public ColumnNode Columns { get { return _rootColumn; } }

		/// <summary>Text of the caption bar.</summary>
		public string CaptionText
		{
			get { return CaptionControl.Text; }
			set
			{
				CaptionControl.Text = value ?? string.Empty;
				Invalidate();
			}
		}

		/// <summary>Images of the menu and tool bar commands.</summary>
		[Browsable(false)]
		public ImageList MenuToolbarImageList { get; set; }

		/// <summary>The tool bar shown above the view.</summary>
		[Browsable(false)]
		public Control Toolbar { get; private set; }

		/// <summary>Shows a tool bar docked at the top of the view's parent area.</summary>
		public void AttachToolbar(Control toolbar)
		{
			if (Toolbar != null) Controls.Remove(Toolbar);
			Toolbar = toolbar;
			if (toolbar != null)
			{
				toolbar.Dock = DockStyle.Top;
				toolbar.Visible = ToolbarVisible;
				Controls.Add(toolbar);
			}
		}

		[DefaultValue(false)]
		public bool ToolbarVisible
		{
			get { return _toolbarVisible; }
			set
			{
				_toolbarVisible = value;
				if (Toolbar != null) Toolbar.Visible = value;
			}
		}

		private bool _toolbarVisible;

		protected override void OnSelectionChanged(ListControlEventArgs e)
		{
			base.OnSelectionChanged(e);
			if (Document != null) Document.OnSelectionChanged(e.Node);
		}

		private const int HeaderHeight = 20;
		private TextBox _editBox;
		private ITreeNodeExt _editNode;
		private int _editColumn;

		/// <summary>The data columns shown right of the node text column.</summary>
		private IEnumerable<ColumnNode> DataColumns
		{
			get { return _rootColumn.ChildList.Cast<ColumnNode>().Where(c => c.Visible); }
		}

		internal override Rectangle WorkingRectangle
		{
			get
			{
				Rectangle rect = base.WorkingRectangle;
				if (Header)
				{
					rect.Y += HeaderHeight;
					rect.Height -= HeaderHeight;
				}
				return rect;
			}
		}

		protected override int OutlineWidth
		{
			get { return DataColumns.Any() ? _rootColumn.Width : base.OutlineWidth; }
		}

		protected override int WidthOfAllColumns
		{
			get { return DataColumns.Any() ? _rootColumn.Width + DataColumns.Sum(c => c.Width) : base.WidthOfAllColumns; }
		}

		/// <summary>Left edges of the columns in client coordinates (the text column first).</summary>
		private List<KeyValuePair<ColumnNode, Rectangle>> ColumnBounds(int top, int height)
		{
			List<KeyValuePair<ColumnNode, Rectangle>> result = new List<KeyValuePair<ColumnNode, Rectangle>>();
			Rectangle wr = WorkingRectangle;
			int x = wr.X - HorSB.Position;
			result.Add(new KeyValuePair<ColumnNode, Rectangle>(_rootColumn, new Rectangle(x, top, _rootColumn.Width, height)));
			x += _rootColumn.Width;
			List<ColumnNode> columns = DataColumns.ToList();
			for (int i = 0; i < columns.Count; ++i)
			{
				int width = columns[i].Width;
				// The last column takes the rest of the view when FitLastColumn is set.
				if (FitLastColumn && i == columns.Count - 1) width = Math.Max(width, wr.Right - x);
				result.Add(new KeyValuePair<ColumnNode, Rectangle>(columns[i], new Rectangle(x, top, width, height)));
				x += width;
			}
			return result;
		}

		protected override void OnPaint(PaintEventArgs pe)
		{
			base.OnPaint(pe);
			if (!Redraw || Document == null) return;
			Graphics g = pe.Graphics;
			Rectangle wr = WorkingRectangle;
			if (Header)
			{
				Rectangle header = new Rectangle(wr.X, wr.Y - HeaderHeight, wr.Width, HeaderHeight);
				g.SetClip(header);
				foreach (KeyValuePair<ColumnNode, Rectangle> c in ColumnBounds(header.Y, HeaderHeight))
				{
					ControlPaint.DrawButton(g, c.Value, ButtonState.Normal);
					Rectangle text = c.Value;
					text.Inflate(-3, 0);
					TextRenderer.DrawText(g, c.Key.HeaderText ?? string.Empty, Font, text, SystemColors.ControlText, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
				}
				g.ResetClip();
			}
			if (!DataColumns.Any()) return;
			g.SetClip(wr);
			foreach (VisibleNode vn in VNodes)
			{
				TreeNodeExt node = vn.Node as TreeNodeExt;
				if (node == null) continue;
				foreach (KeyValuePair<ColumnNode, Rectangle> c in ColumnBounds(vn.Rect.Top, vn.Rect.Height).Skip(1))
				{
					Rectangle cell = c.Value;
					bool selected = node.Selected && (FullRowSelect || !(node is TreeNodeExt2) || ((TreeNodeExt2)node).SelectedColumns.Contains(c.Key.ID));
					if (selected)
						g.FillRectangle(Focused ? SystemBrushes.Highlight : SystemBrushes.ControlLight, cell);
					ColumnType type = node is TreeNodeExt2 ? ((TreeNodeExt2)node).GetColumnType(c.Key.ID) : ColumnType.Text;
					Rectangle text = cell;
					text.Inflate(-3, 0);
					if (type == ColumnType.Button || type == ColumnType.BrowseButton)
					{
						int w = SubButton.CalculateWidth(cell);
						ControlPaint.DrawButton(g, new Rectangle(cell.Right - w, cell.Top, w, cell.Height), ButtonState.Normal);
						text.Width -= w;
					}
					Color color = node.Disabled ? SystemColors.GrayText : (selected && Focused ? SystemColors.HighlightText : SystemColors.WindowText);
					TextRenderer.DrawText(g, node.GetColumnText(c.Key.ID), Font, text, color, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix);
				}
			}
			g.ResetClip();
		}

		/// <summary>The data column at a client point (null for the node text column or outside).</summary>
		protected ColumnNode GetColumnAt(Point pt)
		{
			foreach (KeyValuePair<ColumnNode, Rectangle> c in ColumnBounds(0, 1).Skip(1))
				if (pt.X >= c.Value.Left && pt.X < c.Value.Right) return c.Key;
			return null;
		}

		protected override void OnMouseUp(MouseEventArgs e)
		{
			base.OnMouseUp(e);
			if (e.Button != MouseButtons.Left) return;
			VisibleNode vn = GetVisibleNode(e.Location);
			ColumnNode column = GetColumnAt(e.Location);
			if (vn == null || column == null || !(vn.Node is TreeNodeExt2)) return;
			OnCellClicked((TreeNodeExt2)vn.Node, column.ID, ColumnBounds(vn.Rect.Top, vn.Rect.Height).First(c => c.Key == column).Value);
		}

		/// <summary>A click on a data cell: nothing here; the tree view opens sub-controls.</summary>
		protected virtual void OnCellClicked(TreeNodeExt2 node, int columnID, Rectangle cell)
		{ }

		/// <summary>Edits the text of a data cell in a text box over the cell.</summary>
		protected void BeginCellEdit(ITreeNodeExt node, int columnID, Rectangle cell)
		{
			EndCellEdit(false);
			_editNode = node;
			_editColumn = columnID;
			_editBox = new TextBox { Bounds = cell, Text = node.GetColumnText(columnID), BorderStyle = BorderStyle.FixedSingle };
			_editBox.KeyDown += (s, e) =>
			{
				if (e.KeyCode == Keys.Enter) { EndCellEdit(true); e.Handled = true; }
				else if (e.KeyCode == Keys.Escape) { EndCellEdit(false); e.Handled = true; }
			};
			_editBox.LostFocus += (s, e) => EndCellEdit(true);
			Controls.Add(_editBox);
			_editBox.Focus();
			_editBox.SelectAll();
		}

		/// <summary>Ends the cell edit; commit writes the text and reports the edit.</summary>
		protected void EndCellEdit(bool commit)
		{
			TextBox box = _editBox;
			if (box == null) return;
			_editBox = null;
			ITreeNodeExt node = _editNode;
			_editNode = null;
			if (commit && box.Text != node.GetColumnText(_editColumn))
			{
				node.SetColumnText(_editColumn, box.Text);
				OnCellEdited(node, _editColumn);
			}
			Controls.Remove(box);
			box.Dispose();
			Invalidate();
		}

		/// <summary>Called after a cell's text was changed by the user.</summary>
		protected virtual void OnCellEdited(ITreeNodeExt node, int columnID)
		{
			if (Document != null && Document.EventCallback != null && node is ITreeNodeExt2)
				Document.EventCallback.NodeEdited((ITreeNodeExt2)node, columnID);
		}

		/// <summary>The text box of a running cell edit (null when none runs).</summary>
		protected TextBox CellEditor { get { return _editBox; } }

		[DefaultValue(false)]
		public bool Header { get; set; }

		[DefaultValue(false)]
		public bool FitLastColumn { get; set; }

		[DefaultValue(false)]
		public bool AllowSubColumns { get; set; }

		[DefaultValue(false)]
		public bool HelpIcons { get; set; }

		[DefaultValue(false)]
		public bool UseStandardHelpIcons { get; set; }
	}

	/// <summary>Event data of a node cell of a tree view.</summary>
	public class ListControlTreeEventArgs : ListControlEventArgs
	{
		public ListControlTreeEventArgs(ITreeNode node, int columnID)
			: base(node, ClickArea.NodeText)
		{
			CurrentColumnID = columnID;
		}

		public int CurrentColumnID { get; private set; }
	}

	/// <summary>Tree view with editable data columns on a ListDocTree.</summary>
	public class ListViewTree : ListViewBox
	{
		public ListViewTree()
			: this(null)
		{ }

		public ListViewTree(ListDocTree document)
			: base(document)
		{ }

		public event EventHandler<ListControlTreeEventArgs> NodeEdited;
		public event EventHandler<ListControlTreeEventArgs> ButtonSubControlClick;
		public event EventHandler<ListControlEventArgs> NodeDeleted;

		/// <summary>Delete removes the selected nodes where the document allows it.</summary>
		protected override void OnKeyDown(KeyEventArgs e)
		{
			ListDocTree doc = Document as ListDocTree;
			if (e.KeyCode == Keys.Delete && doc != null && doc.AllowNodeDeleting)
			{
				foreach (ITreeNodeExt2 node in doc.GetSelection().OfType<ITreeNodeExt2>().ToList())
				{
					if (doc.DeleteNode(node))
					{
						EventHandler<ListControlEventArgs> h = NodeDeleted;
						if (h != null) h(this, new ListControlEventArgs(node, ClickArea.None));
					}
				}
				e.Handled = true;
				return;
			}
			base.OnKeyDown(e);
		}

		/// <summary>A click on a cell opens its sub-control: a button raises ButtonSubControlClick, an edit cell
		/// of a document that allows column editing gets a text box.</summary>
		protected override void OnCellClicked(TreeNodeExt2 node, int columnID, Rectangle cell)
		{
			ListDocTree doc = Document as ListDocTree;
			ColumnType type = node.GetColumnType(columnID);
			if (type == ColumnType.Button || type == ColumnType.BrowseButton)
				OnButtonSubControlClick(new ListControlTreeEventArgs(node, columnID));
			else if ((type == ColumnType.Edit || type == ColumnType.H_Edit) && doc != null && doc.AllowColumnEdit && !node.Disabled)
				BeginCellEdit(node, columnID, cell);
		}

		protected override void OnCellEdited(ITreeNodeExt node, int columnID)
		{
			base.OnCellEdited(node, columnID);
			OnNodeEdited(new ListControlTreeEventArgs(node, columnID));
		}

		protected internal virtual void OnNodeEdited(ListControlTreeEventArgs e)
		{
			EventHandler<ListControlTreeEventArgs> h = NodeEdited;
			if (h != null) h(this, e);
		}

		protected internal virtual void OnButtonSubControlClick(ListControlTreeEventArgs e)
		{
			EventHandler<ListControlTreeEventArgs> h = ButtonSubControlClick;
			if (h != null) h(this, e);
		}
	}

	/// <summary>A combo box whose drop-down is a list view of its document.</summary>
	public class ListViewCombo : ListViewBase
	{
		private ContainerForm _popup;

		public ListViewCombo()
			: this(null)
		{ }

		public ListViewCombo(ListDocBase document)
			: base(document)
		{
			Height = 21;
		}

		/// <summary>Opens the drop-down list below the control.</summary>
		public void ShowPopup()
		{
			if (_popup != null || Document == null) return;
			_popup = new ContainerForm(this);
			_popup.FormClosed += (s, e) => _popup = null;
			_popup.Show(FindForm());
		}
	}

	/// <summary>The borderless form that holds the pop-up list of a ListViewCombo.</summary>
	public class ContainerForm : Form
	{
		private readonly PopupListView _list;

		public ContainerForm(ListViewCombo parentView)
		{
			ParentView = parentView;
			FormBorderStyle = FormBorderStyle.None;
			ShowInTaskbar = false;
			StartPosition = FormStartPosition.Manual;
			_list = new PopupListView(parentView.Document);
			Controls.Add(_list);
			Size = new Size(parentView.Width, 200);
			UpdatePosition();
			_list.InitSelection();
		}

		public ListViewCombo ParentView { get; private set; }

		/// <summary>Places the form under its combo.</summary>
		public void UpdatePosition()
		{
			Location = ParentView.PointToScreen(new Point(0, ParentView.Height));
		}

		/// <summary>Closes the pop-up; cancel restores the previous selection.</summary>
		public void ClosePopup(bool cancel)
		{
			if (cancel) _list.PerformSelection();
			Close();
		}
	}
}
