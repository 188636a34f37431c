using System;
using System.Collections;
using System.Linq;
using System.Text;
using System.ComponentModel;
using Torvodex.Common.Controls;
using Torvodex.ListControls.Common;

namespace Torvodex.ListControls
{
	/// <summary>
	/// Represents a multi-column document for ListView
	/// </summary>
	public class ListDocBox : ListDocBase, IListBoxDocument
	{
		/// <summary>
		/// Holds the list of the views that are associated to this document
		/// </summary>
		private readonly ArrayList _viewRegistered;
		/// <summary>
		/// Holds column names in the order they are specified in constructor
		/// </summary>
		private readonly ArrayList _columnIDs;
		/// <summary>
		/// Holds the index of the current view for data access
		/// </summary>
		private int _dataCurrentView;
		/// <summary>
		/// Holds the index of the current view for data drawing
		/// </summary>
		private int _drawCurrentView;
		/// <summary>
		/// Holds the ID of the sorting column
		/// </summary>
		private int _sortColumnID;
		/// <summary>
		/// Holds the value indicating whether the columns are auto-indexed
		/// </summary>
		private bool _autoColumnID;

		/// <summary>
		/// Initializes a new instance of the <see cref="ListDocBox"/> class.
		/// </summary>
		public ListDocBox()
			: this(DocDataMode.Internal, 0)
		{ }

		/// <summary>
		/// Initializes a new instance of the <see cref="ListDocBox"/> class with the specified
		/// document data mode and the specified number of data columns.
		/// </summary>
		/// <param name="docMode">Document data mode</param>
		/// <param name="columnCount">The number of columns to create</param>
		public ListDocBox(DocDataMode docMode, int columnCount)
			: base(docMode)
		{
			if (columnCount < 0)
				throw new ArgumentOutOfRangeException();

			_viewRegistered = new ArrayList(0);
			_dataCurrentView = -1;
			_drawCurrentView = -1;

			_sortColumnID = -1;
			_autoColumnID = true;

			// Create column IDs
			_columnIDs = new ArrayList(columnCount);
			// Column ids start at 1, so for three columns they are 1, 2, 3.
			for (int i = 1; i <= columnCount; ++i)
			{
				_columnIDs.Add(i);
			}
		}

		/// <summary>
		/// Creates the root node
		/// </summary>
		protected override void CreateRoot()
		{
			TreeNodeExt root = new TreeNodeExt(this);
			// The root is created as an open, visible parent so that top-level rows can be shown
			// beneath it.
			root.SetFlags(NodeStateBits.bitParent | NodeStateBits.bitVisible | NodeStateBits.bitOpen, 0);
			RootNode = root;
		}

		/// <summary>
		/// Gets or sets sorting order for the list box document
		/// </summary>
		[Description("Determines the sorting order used by the document to sort the nodes.")]
		[Browsable(true)]
		[DefaultValue(SortOrder.None)]
		public override SortOrder SortingOrder
		{
			get
			{
				return base.SortingOrder;
			}

			set
			{
				// Callback
				if (Update == true)
				{
					// The callback may cancel the change through process. The current sort column
					// id is passed, since changing the order does not change which column is
					// sorted.
					bool process = true;
					if (EventCallback is IEventCallbackExt)
						((IEventCallbackExt)EventCallback).ColumnSorting(_sortColumnID, out process);

					if (process == true)
					{
						base.SortingOrder = value;

						if (EventCallback is IEventCallbackExt)
							((IEventCallbackExt)EventCallback).ColumnSorted(_sortColumnID, value);
					}
				}
				else base.SortingOrder = value;
			}
		}

		/// <summary>
		/// Gets or sets the ID of the column based on which the items are sorted
		/// </summary>
		[Description("Indicates the ID of the column used to sort the nodes.")]
		[Browsable(true)]
		[DefaultValue(-1)]
		public int SortColumnID
		{
			get
			{
				return _sortColumnID;
			}

			set
			{
				if (_sortColumnID == value)
					return;

				// -1 turns sorting off and also clears the sort order. 0 is accepted without being
				// in the column list, which lets the sort use the node's own text.
				if (value == -1)
				{
					_sortColumnID = -1;
					SortingOrder = SortOrder.None;
				}
				else if ((value != 0) && (_columnIDs.Contains(value) == false))
					throw new ArgumentOutOfRangeException("value", string.Format("Sort failed. There is no such a column id:{0} in the document", value));
				else
				{
					// Callback
					IEventCallbackExt callback = EventCallback as IEventCallbackExt;
					bool process = true;
					if (callback != null)
						callback.ColumnSorting(value, out process);

					if (process == true)
					{
						_sortColumnID = value;
						Dirty = true;

						// Rows are re-sorted right away only when updates are enabled and an order
						// is set; otherwise only Dirty is raised.
						if (Update == true && SortingOrder != SortOrder.None)
						{
							// Sort the nodes and notofy the views
							((TreeNode)RootNode).SortChildNodes(true, true);
							DirtyOrder = true;
							UpdateAllViews();
						}

						if (callback != null)
							callback.ColumnSorted(_sortColumnID, SortingOrder);
					}
				}
			}
		}

		/// <summary>
		/// Gets the number of the data columns held by the document
		/// </summary>
		[Browsable(true)]
		[Description("Indicates the number of data columns that are currently held by the document.")]
		public int ColumnCount
		{
			get
			{
				return _columnIDs.Count;
			}
		}

		/// <summary>
		/// Gets or sets the current <see cref="ListViewBox" /> which is visible to the user
		/// </summary>
		/// <exception cref="ArgumentOutOfRangeException"></exception>
		[Description("Not supported yet")]
		[Browsable(false)]
		[DefaultValue(null)]
		public ListViewBox CurrentView
		{
			get
			{
				if (_dataCurrentView != -1)
					return _viewRegistered[_dataCurrentView] as ListViewBox;

				return null;
			}

			set
			{
				// Set the CurrentView to nothing
				if (value == null)
				{
					_dataCurrentView = -1;
				}
					// Set view
				else
				{
					// 1. Try to find it in the register views list
					int index = _viewRegistered.IndexOf(value);

					// 2. If it's not registered, schedule to load when SetDocument will be called
					if (index == -1)
					{
						index = Views.IndexOf(value);
						if (index == -1)
							throw new ArgumentOutOfRangeException();

						// A view that is known to the document but not registered maps to -1, the
						// same index used for no current view.
						index = -1;
					}

					_dataCurrentView = index;
				}
			}
		}

		/// <summary>
		/// Gets or sets the value that determines whether the columns are auto-indexed
		/// </summary>
		[Description("Determines whether the document generates ids for data columns automatically.")]
		[DefaultValue(true)]
		[Browsable(true)]
		public bool GenerateColumnID
		{
			get
			{
				return _autoColumnID;
			}

			set
			{
				_autoColumnID = value;
			}
		}

		/// <summary>
		/// Associates a view to this document
		/// </summary>
		/// <param name="listView">External view that must be associated with this document</param>
		/// <param name="initialView">Initial view for this secondary view</param>
		/// <exception cref="ArgumentNullException"></exception>
		/// <exception cref="InvalidOperationException"></exception>
		public void RegisterView(ListViewBox listView, ListViewBox initialView)
		{
			if (_viewRegistered.Contains(listView) == true)
				throw new InvalidOperationException();

			// A registered initial view must be registered with this document
			if ((initialView != null) && (initialView.DocumentUsage == DocViewRelation.ViewIsRegistered) && (_viewRegistered.Contains(initialView) == false))
				throw new InvalidOperationException();

			_viewRegistered.Add(listView);

			// We have to set view flag accordig to parameter 'initialView'
			int flag;
			// -2 is the flag for no initial view, -1 for the primary view, and a value of zero or
			// more is the index of the registered view whose node state is used.
			if (initialView == null)
				flag = -2;
			else if (initialView.DocumentUsage == DocViewRelation.ViewIsRegistered)
				flag = _viewRegistered.IndexOf(initialView);
			else // (initialView.DocumentUsage == DocViewRelation.ViewIsPrimary)
				flag = -1;

			foreach (TreeNodeExt node in Nodes)
				node.AddNodeFlags(flag);
		}

		/// <summary>
		/// Removes a view that was associated to this document using RegisterView
		/// </summary>
		/// <param name="listView">External view that must be unregistered</param>
		public void UnregisterView(ListViewBox listView)
		{
			int index = _viewRegistered.IndexOf(listView);
			if (index == -1)
				return;

			// Removing the view shifts later views down by one, so the per-node flags are removed
			// at the same index to keep both lists aligned.
			_viewRegistered.Remove(listView);

			if (_dataCurrentView == index)
				_dataCurrentView = -1;
			else if (_dataCurrentView > index)
				--_dataCurrentView;

			if (_drawCurrentView == index)
				_drawCurrentView = -1;
			else if (_drawCurrentView > index)
				--_drawCurrentView;

			foreach (TreeNodeExt node in Nodes)
				node.RemoveNodeFlags(index);
		}

		/// <summary>
		/// Adds a new column to the document 
		/// </summary>
		/// <param name="id">The id of the new column</param>
		/// <returns>The id of the new column</returns>
		/// <exception cref="ArgumentOutOfRangeException"></exception>
		public int AddDataColumn(int id)
		{
			// Generate a new id
			// Start from 1 and increment by 1, and try not to duplicate existing column IDs
			if (_autoColumnID == true)
			{
				if (_columnIDs.Count == 0)
				{
					id = 1;
				}
				else
				{
					// The new id is one more than the last column's id, not one more than the
					// highest. With ids 1, 5, 3 the next id is 4, so a manually added id can
					// collide later when auto-generation is switched back on.
					id = (int)_columnIDs[_columnIDs.Count - 1] + 1;
				}
			}
			else
			{
				// Check whether a column with such a id already exists
				if (_columnIDs.Contains(id))
					throw new ArgumentOutOfRangeException("id", string.Format("Column with id {0} already exists", id));
			}

			// Add column
			_columnIDs.Add(id);

			foreach (TreeNodeExt node in Nodes)
				node.AddColumn(id);

			return id;
		}

		/// <summary>
		/// Removes the data column for the specified id form the current document
		/// </summary>
		/// <param name="columnId">The id of the column which should be removed from the document</param>
		/// <exception cref="ArgumentOutOfRangeException"></exception>
		public void RemoveDataColumn(int columnId)
		{
			// The position is found before removal because nodes store column data by position as
			// well as by id.
			int index = _columnIDs.IndexOf(columnId);
			if (index < 0)
				throw new ArgumentOutOfRangeException();

			foreach (TreeNodeExt node in Nodes)
				node.RemoveColumn(columnId, index);

			// The id is removed only after every node has dropped its column, so the position
			// passed to the nodes is still valid.
			_columnIDs.RemoveAt(index);
		}

		/// <summary>
		/// This function is still not supported
		/// </summary>
		/// <param name="items">Not supported</param>
		/// <returns>Not supported</returns>
		public override bool AddNodesStructure(TreeItemData[] items)
		{
			throw new InvalidOperationException();
		}

		private void AddChilds(TreeItemDataExt[] items, ITreeNodeExt parent, ref int pos)
		{
			TreeItemExt item;
			ITreeNodeExt child = null;

			// The list is flat and ordered depth-first; pos is shared across recursion so each
			// item is consumed exactly once. An item one level below the parent becomes its child,
			// a deeper item recurses under the last added child, and a shallower or equal item
			// returns control to an ancestor.
			while (pos < items.GetLength(0))
			{
				if (items[pos].Level == (parent.Level + 1))
				{
					item = new TreeItemExt(items[pos], _columnIDs.Count);
					child = (ITreeNodeExt)(parent.AddChild(item, items[pos].Level));
					if (items[pos].ColumnTexts == null)
						child.SetColumnInheritation(true);
					else if (items[pos].ColumnInheritation == null)
						child.SetColumnsText(items[pos].ColumnTexts);
					else
					{
						// Start with every column inherited, then clear inheritance only for the
						// columns flagged false, so the text is stored just for those. Both arrays
						// are indexed by column position, so they must have at least ColumnCount
						// entries.
						child.SetColumnInheritation(true);
						for (int i = 0; i < _columnIDs.Count; ++i)
						{
							if (items[pos].ColumnInheritation[i] == false)
							{
								int id = (int)_columnIDs[i];
								child.SetColumnInheritation(id, false);
								item.SetColumnText(id, items[pos].ColumnTexts[i]);
							}
						}
					}

					// An Id of -1 asks the document to generate an identifier for the node.
					child.ID = items[pos].Id == -1 ? GenerateId() : items[pos].Id;

					++pos;
				}
				else if (items[pos].Level > (parent.Level + 1))
				{
					// When the first item under this parent is already too deep, child is still
					// null, so the structure is invalid and the build fails.
					if (child == null)
						throw new InvalidOperationException();
					AddChilds(items, child, ref pos);
				}
				else if (items[pos].Level <= parent.Level)
				{
					return;
				}
			}
		}

		/// <summary>
		/// Reconstruct the document's hierarchy with the items in the specified array
		/// </summary>
		/// <param name="items">An array of <see cref="TreeItemDataExt" /> structures</param>
		/// <returns>Indicates whether the opereaton was successful</returns>
		/// <exception cref="ArgumentNullException"></exception>
		/// <exception cref="InvalidOperationException"></exception>
		public virtual bool AddNodesStructure(TreeItemDataExt[] items)
		{
			if (DocMode != DocDataMode.Internal)
				throw new InvalidOperationException();

			if ((items == null) || (items.Length == 0))
				throw new ArgumentNullException();

			using (DocumentUpdateDisabler disabled = new DocumentUpdateDisabler(this))
			{
				RemoveAll();

				try
				{
					int pos = 0;
					AddChilds(items, RootNode as ITreeNodeExt, ref pos);
				}
				catch (Exception)
				{
					// Any failure while building clears the partial hierarchy, so the document
					// ends up either fully loaded or empty.
					RootNode.RemoveChilds(true);
					return false;
				}
			}

			return true;
		}

		/// <summary>
		/// The list of columns for the current document
		/// </summary>
		internal ArrayList ColumnIDs
		{
			get
			{
				return _columnIDs;
			}
		}

		/// <summary>
		/// Returns the number of the secondary views registered to this document
		/// </summary>
		internal int RegisteredViewCount
		{
			get
			{
				return _viewRegistered.Count;
			}
		}

		/// <summary>
		/// Sets the <see cref="ListView" /> used for drawing columns
		/// </summary>
		/// <exception cref="ArgumentOutOfRangeException"></exception>
		internal ListViewBox DrawView
		{
			set
			{
				// 1. Try to find it in the register views list
				_drawCurrentView = _viewRegistered.IndexOf(value);

				// 2. If it's not registered, schedule to load when SetDocument will be called
				if (_drawCurrentView == -1)
				{
					_drawCurrentView = Views.IndexOf(value);
					if (_drawCurrentView == -1)
						throw new ArgumentOutOfRangeException();

					// As with CurrentView, a view found only in Views is stored as -1.
					_drawCurrentView = -1;
				}
			}
		}

		/// <summary>
		/// Gets the <see cref="TreeNodeExt" /> index of <see cref="ListView" /> used for data access
		/// </summary>
		internal int ViewIndexForData
		{
			get { return _dataCurrentView; }
		}

		/// <summary>
		/// Gets the <see cref="TreeNodeExt" /> index of <see cref="ListView" /> used for drawing data
		/// </summary>
		internal int ViewIndexForDraw
		{
			get { return _drawCurrentView; }
		}

		/// <summary>
		/// Gets the sort image for the given column
		/// </summary>
		internal CommonImages GetSortImage(ColumnNode column)
		{
			// Set default sort image
			CommonImages image = CommonImages.COMM_DOT_INTERIOR;

			// Show image only for the sorted column and if it is sortable
			if (column.IsSortable && column.ID == SortColumnID)
			{
				switch (SortingOrder)
				{
					case SortOrder.Ascending:
						// An ascending sort shows a down caret and a descending sort shows an up
						// caret. Any other column gets the default image.
						image = CommonImages.ARROW_CARET_DOWN;
						break;
					case SortOrder.Descending:
						image = CommonImages.ARROW_CARET_UP;
						break;
				}
			}

			return image;
		}

		/// <summary>
		/// Notifies all the views that are attached to this document of changes
		/// </summary>
		internal override void UpdateAllViews()
		{
			// Prepare the views
			foreach (ListViewBase view in _viewRegistered)
				view.DirtyView = true;

			// Notify regualr views
			base.UpdateAllViews();
		}

		internal override string GetDefaultDropData(ITreeNodeCollection nodes)
		{
			string result;

			// In full-row mode each row becomes the node text followed by its column texts,
			// separated by tabs, with rows separated by newlines.
			if (Views.First.FullRowSelect == true)
			{
				// Build string
				StringBuilder sb = new StringBuilder();
				foreach (ITreeNodeExt node in nodes)
				{
					sb.Append(node.Text);
					string[] texts = node.GetColumnsText();
					foreach (string text in texts)
						sb.AppendFormat("\t{0}", text);

					sb.Append("\n");
				}

				// Drops the trailing newline. An empty node collection leaves the builder empty,
				// and this call would then throw.
				sb.Remove(sb.Length - 1, 1);
				result = sb.ToString();
			}
			else
				result = base.GetDefaultDropData(nodes);

			return result;
		}

		/// <summary>
		/// Called when a column is about to be sized
		/// </summary>
		internal bool OnColumnSizing(int id)
		{
			bool process = true;
			if (EventCallback is IEventCallbackExt)
				((IEventCallbackExt)EventCallback).ColumnSizing(id, out process);

			return process;
		}

		/// <summary>
		/// Called when a column has been sized
		/// </summary>
		internal void OnColumnSized(int id)
		{
			if (EventCallback is IEventCallbackExt)
				((IEventCallbackExt)EventCallback).ColumnSized(id);
		}
	}
}
