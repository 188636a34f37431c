/*
 * A tree document whose nodes carry per-column data that may be shown as sub-controls such as
 * combo boxes, color selectors, numeric up-downs or date-time pickers. The editing behaviour for
 * attached views is held as flags in one EditMode value, and each Allow/Add boolean property reads
 * or toggles a single bit of it. In internal data mode with sharing on, the document itself serves
 * as the ISubControlCollection of shared sub-control definitions kept in a SortedList keyed by ID;
 * in external mode a caller-supplied ISubControl is attached instead. AddNodesStructure rebuilds
 * the whole tree from a flat, level-ordered array and resolves each column's sub-control ID
 * against that shared list, so the definitions must be registered before the structure is loaded.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Torvodex.ListControls.Data;
using System.Collections;
using System.ComponentModel;

namespace Torvodex.ListControls
{
	
	public class ListDocTree : ListDocBox , IListTreeDocument, ISubControlCollection
	{
		/// <summary>
		/// Shared sub-control definitions keyed by ID; null means sharing is off, which
		/// ShareSubControls reports and which setting AllowSubControls to false forces.
		/// </summary>
		private SortedList			_sharedControls;
		/// <summary>
		/// Sub-control source for external data mode, set only by AttachSubControlData.
		/// </summary>
		private ISubControl			_controlData;

		/// <summary>
		/// When true, AddSubControl overloads taking an id replace it with the next counter value,
		/// and the overloads without an id are allowed; when false, only the id overloads work and
		/// the caller's id must be unused.
		/// </summary>
		private bool				_autoControlID;
		/// <summary>
		/// Next automatic ID; it only increases, so IDs are not reused after RemoveSubControl or
		/// RemoveAll.
		/// </summary>
		private int					_controlCounter;
		private bool				_useSubControls;

		private EditMode			_editMode;
		private string				_defaultNodeName;

		public				ListDocTree()
								: this( DocDataMode.Internal, 0 ) 
							{}

		public				ListDocTree( DocDataMode docMode , int columnCount )
								: base( docMode , columnCount )
							{
								_sharedControls = null;
								_autoControlID = true;
								_controlCounter = 0;
								_controlData = null;
								_useSubControls = false;
								_editMode = EditMode.NodeDragOut | EditMode.ContinueEditWhenInvalidate;
								_defaultNodeName = "New item";
							}

		/// <summary>
		/// RootNode's getter casts the root to ITreeNodeExt2, so the root is created as the
		/// extended node type, flagged as an open, visible parent.
		/// </summary>
		protected override void CreateRoot()
		{
			TreeNodeExt2 node = new TreeNodeExt2( this );
			node.SetFlags( NodeStateBits.bitParent |
							NodeStateBits.bitVisible |
							NodeStateBits.bitOpen , 0  );
			this.RootNode = node;
		}

		[ Browsable( false ) ]
		public new ITreeNodeExt2	RootNode
		{
			get { return (ITreeNodeExt2)base.RootNode; }
			protected set { base.RootNode = value; }
		}

		[ DefaultValue( false ) ]
		[ Description( "Determines whether the data columns in the document can contain sub-controls." ) ]
		[ Browsable( true ) ]
		public bool			AllowSubControls
		{
			get { return _useSubControls; }
			// Turning sub-controls off also drops the shared list, so ShareSubControls reads false
			// afterwards; turning them back on does not recreate it.
			set 
			{
				_useSubControls = value;
				if ( !value && _sharedControls != null )
				{
					_sharedControls.Clear();
					_sharedControls = null;
				}
			}
		}

		[ Description( "Specifies the mode of editing the nodes in the attached view(s)." ) ]
		[ Browsable( true ) ]
		[ DefaultValue( EditMode.None ) ]
		public EditMode			NodeEditMode
		{
			get { return _editMode ; }
			set { _editMode = value; }
		}

		/// <summary>
		/// Each boolean below maps to one EditMode bit: the getter tests it and the setter sets or
		/// clears only that bit, leaving the other flags unchanged.
		/// </summary>
		[ DefaultValue( false ) ]
		[ Browsable( true ) ]
		[ Description( "Determines whether the user can edit node text in the attached view control." ) ]
		public bool				AllowNodeEdit
		{
			get { return ( _editMode & EditMode.NodeEdit ) != 0; }
			set 
			{
				if ( value ) _editMode |= EditMode.NodeEdit;
				else _editMode &= ~EditMode.NodeEdit;
			}
		}
		
		[ Description( "Determines whether the user can edit text of node columns in the attached view control." ) ]
		[ Browsable( true ) ]
		[ DefaultValue( false ) ]
		public bool				AllowColumnEdit
		{
			get { return ( _editMode & EditMode.ColumnEdit ) != 0; }
			set 
			{
				if ( value ) _editMode |= EditMode.ColumnEdit;
				else _editMode &= ~EditMode.ColumnEdit;
			}
		}

		[ Description( "Determines whether the user can add a new node in the attached view control." ) ]
		[ DefaultValue( false ) ]
		[ Browsable( true ) ]
		public bool				AllowNodeAdding
		{
			get { return ( _editMode & EditMode.NodeAdd ) != 0; }
			set 
			{
				if ( value ) _editMode |= EditMode.NodeAdd;
				else _editMode &= ~EditMode.NodeAdd;
			}
		}

		[ DefaultValue( false ) ]
		[ Description( "Determines whether the user can delete a node in the attached view control." ) ]
		[ Browsable( true ) ]
		public bool				AllowNodeDeleting
		{
			get { return ( _editMode & EditMode.NodeDelete ) != 0; }
			set 
			{
				if ( value ) _editMode |= EditMode.NodeDelete;
				else _editMode &= ~EditMode.NodeDelete;
			}
		}
		[ DefaultValue( false ) ]
		[ Browsable( true ) ]
		[ Description( "Specifies whether the node added by the user will be generated externally or automatically by the document." ) ]
		public bool				AddNodeExternal
		{
			get { return ( _editMode & EditMode.AddExternal ) != 0; }
			set 
			{
				if ( value ) _editMode |= EditMode.AddExternal;
				else _editMode &= ~EditMode.AddExternal;
			}
		}
		[ DefaultValue( false ) ]
		[ Browsable( true ) ]
		[ Description( "Specifies whether the node added by the user will be added as a child node to the node where the adding operation took place." ) ]
		public bool				AddNodeAsChild
		{
			get { return ( _editMode & EditMode.AddAsChild ) != 0; }
			set 
			{
				if ( value ) _editMode |= EditMode.AddAsChild;
				else _editMode &= ~EditMode.AddAsChild;
			}
		}
		[ DefaultValue( false ) ]
		[ Browsable( true ) ]
		[ Description( "Specifies whether the newly added node will inherit column data from its parent node." ) ]
		public bool				AddNodeInheritColumns
		{
			get { return ( _editMode & EditMode.AddParentInherit ) != 0; }
			set 
			{
				if ( value ) _editMode |= EditMode.AddParentInherit;
				else _editMode &= ~EditMode.AddParentInherit;
			}
		}

		[ DefaultValue( false ) ]
		[ Browsable( true ) ]
		[ Description( "Specifies whether the edit mode will be set for the newly added node." ) ]
		public bool				AddNodeAndEdit
		{
			get { return ( _editMode & EditMode.AddAndEdit ) != 0; }
			set 
			{
				if ( value ) _editMode |= EditMode.AddAndEdit;
				else _editMode &= ~EditMode.AddAndEdit;
			}
		}

		[ Description( "Determines the default name used for the newly added node when no node name was specified by the user." ) ]
		[ DefaultValue( "New item" ) ]
		[ Browsable( true ) ]
		public string				DefaultAddedNodeName
		{
			get { return _defaultNodeName ; }
			set 
			{
				// Null and empty names are both rejected with ArgumentNullException, so the
				// default name is never empty.
				if ( string.IsNullOrEmpty( value ) )
					throw new ArgumentNullException();
				_defaultNodeName = value; 
			}
		}

		[ Description( "Specifies whether the nodes can be dragged and dropped into the list view control." ) ]
		[ DefaultValue( false ) ]
		[ Browsable( true ) ]
		public bool				AllowNodeDraggingIn
		{
			get { return ( _editMode & EditMode.NodeDragIn ) != 0; }
			set 
			{
				if ( value ) _editMode |= EditMode.NodeDragIn;
				else _editMode &= ~EditMode.NodeDragIn;
			}
		}
		[ Description( "Specifies whether the nodes can be dragged out from the list view control." ) ]
		[ Browsable( true ) ]
		[ DefaultValue( true ) ]
		public override bool		AllowNodeDraggingOut
		{
			get { return ( _editMode & EditMode.NodeDragOut ) != 0; }
			set 
			{
				// Unlike the other flag properties, this one also writes the inherited DragOut
				// value.
				DragOut = value;
				if ( value ) _editMode |= EditMode.NodeDragOut;
				else _editMode &= ~EditMode.NodeDragOut;
			}
		}

		[ DefaultValue( false ) ]
		[ Description( "Specifies whether the nodes can be moved by drag&drop operations within the list view control." ) ]
		[ Browsable( true ) ]
		public bool				AllowNodeMoving
		{
			get { return ( _editMode & EditMode.NodeMove ) != 0; }
			set 
			{
				if ( value ) _editMode |= EditMode.NodeMove;
				else _editMode &= ~EditMode.NodeMove;
			}
		}

		[ DefaultValue( false ) ]
		[ Browsable( true ) ]
		[ Description( "Specifies whether the nodes can be copied when moved within the list view control." ) ]
		public bool				AllowNodeCopyAndMove
		{
			get { return ( _editMode & EditMode.NodeCopyAndMove ) != 0; }
			set 
			{
				if ( value ) _editMode |= EditMode.NodeCopyAndMove;
				else _editMode &= ~EditMode.NodeCopyAndMove;
			}
		}

		[ DefaultValue( true ) ]
		[ Browsable( true ) ]
		[ Description( "Specifies whether control remains in edit mode when new name is not valid." ) ]
		public bool					ContinueEditWhenInvalidate
		{
			get { return ( _editMode & EditMode.ContinueEditWhenInvalidate ) != 0; }
			set
			{
				if ( value ) _editMode |= EditMode.ContinueEditWhenInvalidate;
				else _editMode &= ~EditMode.ContinueEditWhenInvalidate;
			}
		}
		

		[ DefaultValue( false ) ]
		[ Browsable( true ) ]
		[ Description( "Tells the document whether to use the shared sub-controls data in internal data mode." ) ]
		public bool				ShareSubControls
		{
			get { return _sharedControls != null; }
			set
			{
				// Allowed only in internal mode with AllowSubControls on, and it throws otherwise
				// even when the value would not change. Setting true keeps an existing list;
				// setting false clears and drops it.
				if ( DocMode != DocDataMode.Internal || !_useSubControls )
					throw new InvalidOperationException();
				if ( value && _sharedControls == null )
					_sharedControls = new SortedList();
				if ( !value && _sharedControls != null )
				{
					_sharedControls.Clear();
					_sharedControls = null;
				}
			}
		}

		[ DefaultValue( true ) ]
		[ Description( "Determines whether the document generates ids for shared sub-controls automatically." ) ]
		[ Browsable( true ) ]
		public bool				GenerateSubControlID
		{
			get { return _autoControlID; }
			set { _autoControlID = value; }
		}
		
		[ Browsable( false ) ]
		public bool				HasErrors
		{
			get
			{
				// True when any node in Nodes reports errors; every node must be a TreeNodeExt2,
				// since Cast throws InvalidCastException on any other type.
				return Nodes.Cast<TreeNodeExt2>().Any( node => node.HasErrors );
			}
		}

		public ISubControlCollection GetSharedControls()
		{
			// Hands out the document itself as the collection, and returns null outside internal
			// mode or while sharing is off.
			if ( DocMode != DocDataMode.Internal || _sharedControls == null )
				return null;
			return this;
		}

		public void AttachSubControlData( ISubControl controlData )
		{
			// Valid only in external mode with sub-controls allowed; the given source replaces any
			// earlier one.
			if ( DocMode != DocDataMode.External || !_useSubControls )
				throw new InvalidOperationException();
			if ( controlData == null )
				throw new ArgumentNullException();
			_controlData = controlData;
		}

		public override bool AddNodesStructure( TreeItemDataExt[] items )
		{
			// The base array type is refused; structures load only through the TreeItemDataExt2
			// overload.
			throw new InvalidOperationException();
		}

		/// <summary>
		/// Recursive descent over a flat array, with pos shared by reference across all calls. An
		/// item one level below parent becomes its child, a deeper item is passed to a recursive
		/// call with the last added child as parent, and an item at parent's level or above returns
		/// to the caller. If the root's Level is 0, levels 1,2,2,1 give: item 0 added to the root,
		/// items 1 and 2 added under it by a nested call that returns at item 3, which is then
		/// added to the root.
		/// </summary>
		private void		AddChilds( TreeItemDataExt2[] items , ITreeNodeExt2 parent , ref int pos )
		{
			TreeItemExt2	tempItem;
			ITreeNodeExt2	lastAdded = null;

			while ( pos < items.GetLength( 0 ) )
			{
				if ( items[ pos ].Level == parent.Level + 1 )
				{
					// The item gets one column slot per entry of ColumnIDs; the item's arrays are
					// indexed by column position i, while the node methods take the column ID read
					// from ColumnIDs[i].
					tempItem = new TreeItemExt2( items[ pos ] , ColumnIDs.Count );
					lastAdded = (ITreeNodeExt2)parent.AddChild( tempItem , items[ pos ].Level );

					// Four cases: no ColumnTexts means the node inherits every column; an
					// inheritance mask means it inherits all but the columns marked false, which
					// get their own text or sub-control; SubControlIDs without a mask set every
					// column; texts with neither array are rejected with ArgumentException.
					if ( items[ pos ].ColumnTexts == null )
					{
						lastAdded.SetColumnInheritation( true );
					}
					else if ( items[pos].ColumnInheritation != null )
					{
						lastAdded.SetColumnInheritation( true );
						int cid;

						// Without SubControlIDs, each non-inherited column is plain text.
						if ( items[ pos ].SubControlIDs == null )
						{
							for ( int i = 0 ; i < ColumnIDs.Count ; i ++ )
							{
								if ( items[ pos ].ColumnInheritation[ i ] == false )
								{
									cid = (int)ColumnIDs[ i ];
									lastAdded.SetColumnInheritation( cid , false );

									tempItem.SetColumnText( cid , items[ pos ].ColumnTexts[i] );
								}
							}
						
						}
						else
						{
							for ( int i = 0 ; i < ColumnIDs.Count ; i ++ )
							{
								if ( items[ pos ].ColumnInheritation[ i ] == false )
								{
									cid = (int)ColumnIDs[ i ];
									lastAdded.SetColumnInheritation( cid , false );

									// -1 marks a plain text column; any other value must be a key
									// in the shared list, since the SortedList indexer yields null
									// for a missing key and that is turned into
									// ArgumentOutOfRangeException.
									if ( items[ pos ].SubControlIDs[ i ] == -1 )
									{
										tempItem.SetColumnType( cid , ColumnType.Text );
										tempItem.SetColumnText( cid , items[pos].ColumnTexts[i] );
									}
									else
									{
										int subID = items[ pos ].SubControlIDs[ i ];
										SubControlData	scd = _sharedControls[ subID ] as SubControlData;
										if ( scd == null )
											throw new ArgumentOutOfRangeException();
										tempItem.SetColumnType( cid , scd.Type );
										tempItem.SetSubControl( cid , scd );
										lastAdded.SetColumnText( cid , items[ pos ].ColumnTexts[i] );
									}
								}
							}
						}
					}
					else if ( items[ pos ].SubControlIDs != null )
					{
						for ( int i = 0 ; i < ColumnIDs.Count ; i ++ )
						{
							int cid = (int)ColumnIDs[ i ];
			
							if ( items[ pos ].SubControlIDs[ i ] == -1 )
							{
								tempItem.SetColumnType( cid , ColumnType.Text );
								tempItem.SetColumnText( cid , items[pos].ColumnTexts[i] );
							}
							else
							{
								int subID = items[ pos ].SubControlIDs[ i ];
								SubControlData	scd = _sharedControls[ subID ] as SubControlData;
								if ( scd == null )
									throw new ArgumentOutOfRangeException();
								tempItem.SetColumnType( cid , scd.Type );
								tempItem.SetSubControl( cid , scd );
								lastAdded.SetColumnText( cid , items[ pos ].ColumnTexts[i] );
							}
						}
						
						
					}
					else
					{
						throw new ArgumentException();
					}

					// An Id of -1 requests a generated ID; any other value is used as given.
					lastAdded.ID = items[ pos ].Id == -1 ? GenerateId() : items[ pos ].Id;

					pos++;
				}
				else if ( items[ pos ].Level > parent.Level + 1 )
				{
					// If no sibling has been added yet, the item skips a level and is rejected.
					if ( lastAdded == null )
						throw new ArgumentException();
					// pos is not advanced here; the recursive call consumes the deeper items and
					// returns at the first item back at this level or above, which this loop then
					// examines again.
					AddChilds( items , lastAdded , ref pos );
				}
				else if ( items[ pos ].Level <= parent.Level )
				{
					return;
				}

			}

		}

		/// <summary>
		/// Replaces the whole tree and needs internal mode with shared sub-controls on and a
		/// non-empty array. The rebuild runs inside a DocumentUpdateDisabler scope that is disposed
		/// on every exit path. An InvalidOperationException during loading removes the partly built
		/// children and returns false; argument exceptions propagate and leave whatever was already
		/// added. An array whose first item is at or above the root's level adds nothing and still
		/// returns true.
		/// </summary>
		public bool				AddNodesStructure( TreeItemDataExt2[] items )
		{
			if ( DocMode != DocDataMode.Internal || _sharedControls == null )
				throw new InvalidOperationException();
			if ( items == null || items.Length == 0 )
				throw new ArgumentNullException();
	
			using ( Common.DocumentUpdateDisabler d = new Common.DocumentUpdateDisabler( this ) )
			{
				RemoveAll();

				try
				{
					int pos = 0;
					AddChilds( items , RootNode as ITreeNodeExt2 , ref pos );
				}
				catch ( InvalidOperationException )
				{
					RootNode.RemoveChilds( true );
					return false;
				}
					
						
			}

			return true;
		}

		#region ISubControlCollection Members

		/// <summary>
		/// These members use _sharedControls directly, so they are meant to be reached through
		/// GetSharedControls, which returns this collection only while the list exists.
		/// </summary>
		IEnumerator				ISubControlCollection.GetEnumerator()
		{
			return _sharedControls.GetEnumerator();
		}

		int					ISubControlCollection.Count
		{
			get
			{
				return _sharedControls.Count;
			}
		}

		ISubControlData				ISubControlCollection.this[ int id ]
		{
			get
			{
				// An unknown ID throws instead of returning null.
				if ( !_sharedControls.Contains( id ) )
					throw new ArgumentOutOfRangeException();
				return _sharedControls[ id ] as ISubControlData;
			}
		}

		/// <summary>
		/// Overloads without an id need automatic IDs and take the next counter value;
		/// ColumnType.None is rejected.
		/// </summary>
		ISubControlData				ISubControlCollection.AddSubControl( ColumnType type )
		{
			if ( !_autoControlID )
				throw new InvalidOperationException();
			if ( type == ColumnType.None )
				throw new ArgumentOutOfRangeException();

			// An ID added by hand while automatic IDs were off can equal a later counter value;
			// SortedList.Add then throws ArgumentException after the counter has already advanced.
			SubControlData	retVal = new SubControlData( _controlCounter++ , type );
			_sharedControls.Add( retVal.ID , retVal );
			return retVal;
		}

		ISubControlData				ISubControlCollection.AddSubControl( ColumnType type , ICollection items )
		{
			if ( !_autoControlID )
				throw new InvalidOperationException();

			SubControlData	retVal;

			// Only ComboBox and ColorSelector take an item list, which must be non-empty; any
			// other type throws. The entry is stored before its items are set.
			switch ( type )
			{
				case ColumnType.ComboBox :
				case ColumnType.ColorSelector :
					if ( items == null || items.Count == 0 )
						throw new ArgumentOutOfRangeException();

					retVal = new SubControlData( _controlCounter++ , type );
					_sharedControls.Add( retVal.ID , retVal );
					retVal.SetItems( items );
					return retVal;
			}

			throw new ArgumentOutOfRangeException();
		}

		ISubControlData				ISubControlCollection.AddSubControl( decimal minimum ,
																decimal maximum ,
																decimal step )
		{
			if ( !_autoControlID )
				throw new InvalidOperationException();

			// Minimum, maximum and step are stored as given, with no check of how they relate to
			// each other.
			SubControlData	scd = new SubControlData( _controlCounter++ , ColumnType.NumericUpDown );
			_sharedControls.Add( scd.ID , scd );
			scd.NumericMinimum = minimum;
			scd.NumericMaximum = maximum;
			scd.NumericStep = step;
			return scd;
		}

		ISubControlData				ISubControlCollection.AddSubControl( DateTime start , 
																DateTime end , 
																DateTimePickerFormat format )
		{
			if ( !_autoControlID )
				throw new InvalidOperationException();
	
			SubControlData	scd = new SubControlData( _controlCounter++ , ColumnType.DateTimeSelector );
			_sharedControls.Add( scd.ID , scd );
			scd.DateTimeStart = start;
			scd.DateTimeEnd = end;
			scd.DateTimeFormat = format;
			return scd;
		}

		ISubControlData				ISubControlCollection.AddSubControl( int id , ColumnType type )
		{
			// With automatic IDs the given id is discarded in favour of the counter; otherwise a
			// used id throws. The second Contains check also catches a counter value that equals
			// an ID added by hand.
			if ( _autoControlID )
				id = _controlCounter++;
			else if ( _sharedControls.Contains( id ) )
				throw new ArgumentOutOfRangeException();
								
			if ( type == ColumnType.None )
				throw new ArgumentOutOfRangeException();
			if ( _sharedControls.Contains( id ) )
				throw new ArgumentOutOfRangeException();

			SubControlData	retVal = new SubControlData( id , type );
			_sharedControls.Add( id , retVal );

			return retVal;
		}

		ISubControlData				ISubControlCollection.AddSubControl( int id ,
																ColumnType type ,
																ICollection items )
		{
			// The counter advances before the type is checked, so a rejected type still consumes
			// an ID; a clash of the counter with an existing key surfaces as ArgumentException
			// from SortedList.Add.
			if ( _autoControlID )
				id = _controlCounter++;
			else if ( _sharedControls.Contains( id ) )
				throw new ArgumentOutOfRangeException();

			SubControlData	retVal;

			switch ( type )
			{
				case ColumnType.ComboBox :
				case ColumnType.ColorSelector :
					if ( items == null || items.Count == 0 )
						throw new ArgumentOutOfRangeException();

					retVal = new SubControlData( id , type );
					_sharedControls.Add( id , retVal );
					retVal.SetItems( items );

					return retVal;
			}

			throw new ArgumentOutOfRangeException();
		}

		ISubControlData				ISubControlCollection.AddSubControl( int id ,
																decimal minimum , 
																decimal maximum ,
																decimal step )
		{
			if ( _autoControlID )
				id = _controlCounter++;
			else if ( _sharedControls.Contains( id ) )
				throw new ArgumentOutOfRangeException();

			SubControlData	tscd = new SubControlData( id , ColumnType.NumericUpDown );
			_sharedControls.Add( tscd.ID , tscd );
			tscd.NumericMinimum = minimum;
			tscd.NumericMaximum = maximum;
			tscd.NumericStep = step;
			return tscd;
		}

		ISubControlData				ISubControlCollection.AddSubControl( int id , 
																DateTime start , 
																DateTime end , 
																DateTimePickerFormat format )
		{
			if ( _autoControlID )
				id = _controlCounter++;
			else if ( _sharedControls.Contains( id ) )
				throw new ArgumentOutOfRangeException();

			SubControlData	scd = new SubControlData( id , ColumnType.DateTimeSelector );
			_sharedControls.Add( scd.ID , scd );
			scd.DateTimeStart = start;
			scd.DateTimeEnd = end;
			scd.DateTimeFormat = format;
			return scd;
		}

		void			ISubControlCollection.RemoveSubControl( int id )
		{
			// Negative ids throw; an unknown non-negative id is ignored, because SortedList.Remove
			// does nothing for a missing key.
			if ( id < 0 ) throw new ArgumentOutOfRangeException();
			_sharedControls.Remove( id );
		}

		void			ISubControlCollection.RemoveAll()
		{
			// Only the definitions are cleared; _controlCounter keeps its value.
			_sharedControls.Clear();
		}

		#endregion


		public override void DragNodes( IDataObject data )
		{
			// Either NodeMove or NodeDragOut permits dragging; DragOut is set true only around the
			// base call and left false afterwards, whatever AllowNodeDraggingOut stored in it.
			if ( ( _editMode & EditMode.NodeMove ) != 0 ||
				 ( _editMode & EditMode.NodeDragOut ) != 0 )
			{
				DragOut = true;
				base.DragNodes( data );
				DragOut = false;
			}
		}

		public override ITreeNode SelectNode( int id  )
		{
			// Every selection refreshes all views, and in this class that refresh also updates the
			// toolbar.
			ITreeNode retVal = base.SelectNode( id );
			UpdateAllViews();
			return retVal;
		}

		public override ITreeNode SelectNode( int id , bool activate , int columnID  )
		{
			ITreeNodeExt2 retval = base.SelectNode( id , activate , columnID ) as ITreeNodeExt2;
			// columnID -1 selects the whole node, so column selections left on it are cleared.
			if ( retval != null && columnID == -1 )
				retval.SelectedColumns.Clear();
			UpdateAllViews();
			return retval;
		}

		internal override string	GetDefaultDropData( ITreeNodeCollection nodes )
		{
			// Only the first attached view's FullRowSelect decides the format. Otherwise each
			// node's selected column texts are joined by tabs and the nodes by newlines, e.g. two
			// nodes with selected columns A,B and C give "A\tB\nC".
			if ( Views.First.FullRowSelect )
			{
				return base.GetDefaultDropData( nodes );
			}
			else
			{
				System.Text.StringBuilder sb = new System.Text.StringBuilder();

				foreach ( ITreeNodeExt2 node in nodes )
				{
					foreach ( int id in node.SelectedColumns )
					{
						sb.Append( node.GetColumnText( id ) );
						sb.Append( "\t" );
					}
					// This strips only the tab after the node's last column, and leaves the text
					// unchanged when the node added no columns.
					if ( sb.Length > 0 && sb[ sb.Length - 1 ] == '\t' ) sb.Remove( sb.Length - 1 , 1 );
					sb.Append( "\n" );
				}
				sb.Remove( sb.Length - 1 , 1 );
				return sb.ToString();
			}
		}

		internal ISubControl		SubControls
		{
			get { return _controlData; }
		}

		internal SortedList			SharedControls
		{
			get { return _sharedControls; }
		}

		internal override void		UpdateAllViews()
		{
			// The toolbar is refreshed before the base class refreshes the views.
			Views.UpdateToolbar();
			base.UpdateAllViews();
		}

	}
}
