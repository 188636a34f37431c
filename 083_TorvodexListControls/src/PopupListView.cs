/*
 * A list view shown inside a ContainerForm drop-down, where hovering and arrow keys only highlight
 * a node, while a click, Enter or Alt+Up/Down commits it to the parent view. InitSelection records
 * the single selected node, so that a later cancel or failed commit can restore it. The private
 * PerformSelection(bool) either commits the highlighted node through the base selection logic and
 * notifies ContainerForm.ParentView, or clears the highlight and puts back the recorded node. The
 * public overload uses _selected to tell whether a commit has already happened.
 */
using System.Drawing;
using System.Windows.Forms;

namespace Torvodex.ListControls
{
	sealed class PopupListView : ListViewBase
	{
		private ITreeNode		_oldSelection;
		private bool			_selected;
		private bool			_expanding;

		public								PopupListView( ListDocBase listDoc )
												: base( listDoc )
											{
												_oldSelection = null;
												_selected = false;
												_expanding = false;

												CaptionControl.IsVisible = false;
												HorizontalScrollBar = false;
												Dock = DockStyle.Fill;
												BorderStyle = BorderStyle.FixedSingle;
												TabStop = false;
												
												SetStyle( ControlStyles.Selectable , false );
											}

		private ContainerForm				ContainerForm
		{
			get { return Parent as ContainerForm; }
		}

		/// <summary>
		/// Only moves the highlight: it clears the current selection, moves the active flag and
		/// scrolls the node into view, without the base selection logic; columnID and forceActive
		/// are ignored.
		/// </summary>
		protected override bool				SelectNode( ITreeNode node ,
																int columnID , bool forceActive )
		{
			if ( node == null ) return false;
			ITreeNodeCollection col = Document.GetSelection();
			col.Selected = false;
			
			ITreeNode oldNode = col.ActiveNode;
			if ( oldNode != null ) oldNode.Active = false;
			node.Selected = true;
			node.Active = true;
			Document.EnsureNodeVisible( node.ID );
			return true;
		}
		

		protected override void				OnMouseMove( MouseEventArgs e )
		{
			// Moves over the right-hand strip as wide as ActiveBorder are ignored, so hovering
			// there leaves the highlight unchanged.
			if ( e.X >= ClientSize.Width - ActiveBorder.Width ) 
				return;
			VisibleNode vn = GetVisibleNode( new Point( e.X , e.Y ) );
			// Hovering highlights the node under the pointer; DirtyView is set only when the
			// highlight actually changes.
			if ( vn != null && !IsNodeSelected( vn.Node , 0 ) )
			{
				SelectNode( vn.Node , 0 , true );
				DirtyView = true;
			}
		}

		protected override void				OnMouseDown( MouseEventArgs e )
		{
			VisibleNode vn = GetVisibleNode( new Point( e.X , e.Y ) );
			bool expand = false;
			// A press on the expander sets _expanding so the following mouse-up does not commit;
			// the popup is widened only when the parent view auto-sizes.
			if ( vn != null && vn.ClickArea == ClickArea.Expand )
			{
				_expanding = true;
				if ( ContainerForm.ParentView.AutoSize )
				{
					expand = true;
				}
			}

			base.OnMouseDown( e );

			if ( expand )
			{
				// After the base handler has processed the press, the popup grows to the optimal
				// width capped at 500, e.g. 620 becomes 500, and it is applied only when wider
				// than the parent view and different from the current width.
				int w = GetOptimalWidth();
				if ( w > 500 ) w = 500;
				if ( w > ContainerForm.ParentView.Width && w != Width )
				{
					Parent.Width = w;
					ContainerForm.UpdatePosition();
				}
			}

		}

		protected override void				OnMouseUp( MouseEventArgs e )
		{
			base.OnMouseUp( e );
			
			// Only a left-button release on the node text or icon commits, and the popup closes
			// only when the commit succeeds.
			if ( e.Button == MouseButtons.Left )
			{
				VisibleNode vn = GetVisibleNode( new Point( e.X , e.Y ) );
				if ( vn != null )
				{
					if ( vn.ClickArea == ClickArea.NodeText ||
						 vn.ClickArea == ClickArea.Icon )
					{						
						if ( !_expanding )
						{
							if ( PerformSelection( true ) )
								ContainerForm.ClosePopup( false );
						}
					}
				}
			}
			// Cleared on every release so the next click can commit again.
			_expanding = false;
		}

		protected override void				OnKeyDown( KeyEventArgs e )
		{
			switch ( e.KeyCode )
			{
				case Keys.Escape :
					// Escape reverts the highlight to the recorded node and closes with true,
					// unlike the false passed after a commit.
					PerformSelection( false );
					ContainerForm.ClosePopup( true );
					break;
				case Keys.Enter :
					// The highlighted node is kept first because a failed commit clears the
					// selection; it is then highlighted again and a Left key is replayed through
					// the base handler when it is open, Right otherwise.
					ITreeNode highlighted = null;
					if ( Document != null && Document.GetSelection().Count > 0 )
						highlighted = Document.GetSelection()[ 0 ];
					if ( PerformSelection( true ) )
						ContainerForm.ClosePopup( false );
					else
					{
						if ( highlighted != null ) SelectNode( highlighted , 0 , true );
						ITreeNodeCollection collection = Document.GetSelection();
						if ( collection.Count > 0 )
							if ( collection[0].Opened )
								base.OnKeyDown( new KeyEventArgs( Keys.Left ) );
							else
								base.OnKeyDown( new KeyEventArgs( Keys.Right ) );
					}
					break;
				case Keys.Up :
				case Keys.Down :
					// Alt+Up/Down commits the first selected node only when it is visible and
					// selectable; without Alt the keys go to the base handler.
					if ( e.Alt ) 
					{
						ITreeNodeCollection collection = Document.GetSelection();
						if ( collection.Count > 0 )
						{
							TreeNode node = (TreeNode)collection[ 0 ];
							if ( node.Visible && node.IsSelectable )
							{
								PerformSelection( true );
								ContainerForm.ClosePopup( false );
							}
						}
					}
					else
						base.OnKeyDown( e );
					break;
				case Keys.Right :
				default :
					base.OnKeyDown( e );
					break;

			}
		}


		protected override void				VerSB_Scroll( object sender , ScrollEventArgs e )
		{
			base.VerSB_Scroll( sender , e );
			UpdateScrollBars();
		}

		/// <summary>
		/// With no document it returns true and does nothing. Committing drops the highlight and
		/// passes the node to the base selection; success notifies the parent view. A cancel or a
		/// refused base selection clears the selection and re-highlights _oldSelection if one was
		/// recorded, else the node just tried. With makeSelect true and nothing highlighted,
		/// nothing changes and true is returned.
		/// </summary>
		private bool						PerformSelection( bool makeSelect )
		{
			if ( Document == null ) return true;
			ITreeNodeCollection nc = Document.GetSelection();
			bool endAndRestore = !makeSelect;
			ITreeNode tempNode = null;

			if ( makeSelect && nc.Count > 0 )
			{
				_selected = true;
				tempNode = nc[ 0 ];
				nc[ 0 ].Selected = false;
				nc[ 0 ].Active = false;
				if ( !base.SelectNode( nc[ 0 ] , 0 , true ) )
				{
					endAndRestore = true;
				}
				else
				{
					ContainerForm.ParentView.OnSelectionChanged( nc[ 0 ] );
				}
			}
			
			if ( endAndRestore )
			{
				nc.Selected = false;
				if ( ActiveNode != null ) ActiveNode.Active = false;
				if ( _oldSelection != null )
				{
					tempNode = _oldSelection;
				}
				//restore active node
				if ( tempNode != null )
				{
					tempNode.Selected = true;
					tempNode.Active = true;
				}
				_selected = false;
			}
			return !endAndRestore;
		}

		/// <summary>
		/// Returns whether a commit has happened since InitSelection.
		/// </summary>
		public bool							PerformSelection()
		{
			// even if popup wasn't active selection needs to be cancelled and view restored
			if ( !_selected ) PerformSelection( false );
			return _selected;
		}

		public void							InitSelection()
		{
			if ( Document == null ) return;
			ITreeNodeCollection col = Document.GetSelection();
			_oldSelection = null;
			_selected = false;
			// Exactly one selected node is recorded for restoring and passed to the base
			// selection; with none, the first visible node is only highlighted; with several,
			// nothing is recorded.
			if ( col.Count == 1 )
			{
				_oldSelection = col[ 0 ];
				base.SelectNode( _oldSelection , 0 , true );
			}
			else if ( col.Count == 0 )
			{
				ITreeNode root = Document.GetFirstVisibleNode( false );
				if ( root != null )
				{
					root.Selected = true;
					root.Active = true;
				}
			}

		}

		public override IListBaseDocument	UsedDocument
		{
			get
			{
				return Document;
			}
			set
			{
				ListDocBase doc = value as ListDocBase;
				// A different document marks the visible nodes as dirty and repaints; assigning
				// the current document, or a value that is not a ListDocBase while none is set,
				// does nothing.
				if ( doc != Document )
				{
					Document = doc;
					DirtyVisibleNodes = true;
					InvalidateIfRedraw();
				}
			}
		}
	}
}
