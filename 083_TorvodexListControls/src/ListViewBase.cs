/*
 * Renders a tree-shaped list document as owner-drawn rows, with its own scrollbars, caption,
 * border and visual style, and turns mouse and keyboard input into selection, expand/collapse and
 * checkbox changes. A ListDocBase is attached through the protected constructor or UsedDocument,
 * and its VisibleCountChanged event marks the row cache dirty. The nested VisibleNodes cache
 * rebuilds the window of on-screen rows lazily from the vertical scroll position whenever it is
 * next read. OnPaint then walks those rows to draw glyphs, checkboxes, icons, text, row lines and
 * tree lines. Two flags coordinate the work: DirtyView requests a repaint and DirtyVisibleNodes
 * requests a row rebuild plus a scrollbar update, and both are gated by Redraw and by
 * SuspendUpdate/ResumeUpdate. Virtual hooks such as OutlineWidth, IsNodeSelected,
 * GetVisibleColumnsRange and ActiveColumnID let derived views add columns.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Linq;
using System.Windows.Forms;
using Torvodex.Common.Controls;
using Torvodex.Common.Tools;
using Torvodex.ListControls.Borders;
using Torvodex.ListControls.Common;
using Torvodex.ListControls.Styles;

namespace Torvodex.ListControls
{
	/// <summary>
	/// Base list/tree view control. It owns its scrollbars, caption, border, style and icon list,
	/// but it does not own the document, which can be shared with other views and is only attached
	/// and detached here.
	/// </summary>
	public class ListViewBase : Control, IListViewBase
	{

		protected const int IconToSelectionSpace = 1;
		private readonly Border _activeBorder;
		private readonly Caption _caption;

		/// <summary>
		/// Both scrollbars are child controls that UpdateScrollBars places by hand. Their Position
		/// and Maximum are in pixels, not rows: the vertical Maximum is VisibleCount * ItemHeight.
		/// </summary>
		private readonly Scrollbar _horSB;
		private readonly Scrollbar _verSB;
		/// <summary>
		/// Private image list. The IconImageList setter copies images into it, so later changes to
		/// the caller's list are not seen here.
		/// </summary>
		private readonly ImageList _imgListIcons;

		private readonly VisualStyle _activeStyle;
		/// <summary>
		/// Cache of the rows currently on screen. It is rebuilt on demand after DirtyVisibleNodes
		/// is set, and every hit test and draw loop reads it.
		/// </summary>
		private readonly VisibleNodes _visibleNodes;
		private readonly IToolTip _toolTipNode;

		// Public props
		private bool _allowTooltips;
		private bool _showVerticalSB;
		private bool _showHorizontalSB;
		/// <summary>
		/// Holds a node that ScrollToNode was asked to show while the control was hidden.
		/// OnVisibleChanged replays that scroll and then clears the field.
		/// </summary>
		private TreeNode _cachedScrollNode;

		private SelectionMode _selectionMode;
		private bool _fullRowSelect;
		private RowLinesMode _rowLinesMode;
		private int _rowHeight;
		private bool _autoFitRow;
		private int _indent;
		private int _rootIndent;
		private bool _treeLines;
		private bool _treeLinesForRootItem;
		private bool _checkBoxes;
		private bool _showNodeIcon;

		private ListDocBase _document;
		private bool _inverseOrder;
		private XPStyle _appearFallback;

		/// <summary>
		/// Last size seen by OnResize, so the rows are rebuilt only when the size really changes.
		/// </summary>
		private Size _oldSize;
		private bool _dirtyView;
		private bool _redraw;
		/// <summary>
		/// Set by OnMouseMove once a drag has been handed to the document. OnMouseUp reads it to
		/// raise NodeDragged and skip the normal click selection.
		/// </summary>
		private bool _dragStart;
		private bool _dragDisable;

		/// <summary>
		/// Where the last mouse-down happened. OnMouseUp, OnClick and OnDoubleClick hit-test this
		/// point, and OnMouseMove uses it for the drag threshold.
		/// </summary>
		private Point _lastClickLocation = Point.Empty;
		private MouseButtons _lastMouseDown;
		private bool _processingEvent;
		/// <summary>
		/// Container control that was active when ProcessingEvent became true. Focus goes back to
		/// it when the flag clears.
		/// </summary>
		private Control _focusedCtl;
		private bool _simpleModeEnabled;
		private Torvodex.ListControls.Common.Error _error;
		private QuickSearch _quickSearch;
		private bool _selectParentOnCollapse;
		/// <summary>
		/// Set only while SelectParentOnCollapseImpl calls SelectNode. SelectNode then takes its
		/// Ctrl-toggle path without any modifier key or mouse state.
		/// </summary>
		private bool _addSelection;
		private Torvodex.ListControls.Common.BlinkTimer _errorsTimer;
		/// <summary>
		/// While true, UpdateScrollBars does nothing. SuspendUpdate sets it and ResumeUpdate clears
		/// it.
		/// </summary>
		private bool _isSuspended;

		public ListViewBase()
		{
			_activeBorder = Border.Create(BorderStyle.FixedSingle);
			_activeStyle = VisualStyle.Create(XPStyle.System);
			_caption = new Caption(this);
			_appearFallback = XPStyle.Standard;

			_redraw = true;
			_oldSize = Size.Empty;

			_showNodeIcon = true;

			_rowLinesMode = RowLinesMode.None;

			AllowDrop = true;
			_autoFitRow = true;
			_inverseOrder = false;
			// Row height is the font height plus 4 pixels; a font height of 13 gives 17, the value
			// declared as RowHeight's default. The ItemFont setter reapplies the same formula
			// while AutoFitRow is on.
			_rowHeight = _activeStyle.Font.Height + 4;

			_treeLines = false;
			_treeLinesForRootItem = true;

			_indent = 19;
			_rootIndent = 0;
			_checkBoxes = false;

			_fullRowSelect = false;
			_selectionMode = SelectionMode.One;

			_selectParentOnCollapse = false;

			_imgListIcons = new ImageList();

			_visibleNodes = new VisibleNodes(this);
			_allowTooltips = true;
			_toolTipNode = new ToolTipImpl();

			// Each scrollbar shares the view's VisualStyle instance, so style changes reach it,
			// and is added to Controls so it paints as a child. The scroll handlers rebuild rows
			// (vertical) or just repaint (horizontal).
			_verSB = new VerticalScrollbar();
			_verSB.Scroll += VerSB_Scroll;
			_verSB.ActiveStyle = _activeStyle;
			Controls.Add(_verSB);
			_showVerticalSB = true;

			_horSB = new HorizontalScrollbar();
			_horSB.Scroll += HorSB_Scroll;
			_horSB.ActiveStyle = _activeStyle;
			Controls.Add(_horSB);
			_showHorizontalSB = true;

			// With UserPaint, AllPaintingInWmPaint and DoubleBuffer set, all drawing goes through
			// OnPaint into an off-screen buffer. ResizeRedraw repaints the whole control when it
			// is resized.
			SetStyle(ControlStyles.ResizeRedraw, true);
			SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.UserPaint, true);
			SetStyle(ControlStyles.DoubleBuffer, true);

			ImeMode = ImeMode.Inherit;
		}

		/// <summary>
		/// Attaches the document and subscribes to VisibleCountChanged in the same way the
		/// UsedDocument setter does; the two paths must stay in step. A null document leaves the
		/// view detached.
		/// </summary>
		protected ListViewBase(ListDocBase ld)
			: this()
		{
			if (ld != null)
			{
				_document = ld;
				ld.AttachView(this);
				ld.VisibleCountChanged += Document_VisibleCountChanged;
			}
		}

		/// <summary>
		/// The view detaches from the document only on an explicit dispose, because the document
		/// may outlive it. The view's own style, border, caption, image list, tooltip and
		/// quick-search objects are released after that.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (_document != null)
				{
					_document.DetachView(this);
				}
			}

			_visibleNodes.Dispose();
			_activeBorder.Dispose();
			_activeStyle.Dispose();
			_caption.Dispose();
			_imgListIcons.Dispose();

			((ToolTipImpl)_toolTipNode).Dispose();

			if (_quickSearch != null)
			{
				_quickSearch.Dispose();
			}

			base.Dispose(disposing);
		}

		protected override void WndProc(ref Message msg)
		{
			// While ProcessingEvent is true, window messages 0x7 and 0x8 are dropped before base
			// processing. This happens for the whole time an event handler keeps the flag raised.
			if (ProcessingEvent)
			{
				if (msg.Msg == 0x7 || 0x8 == msg.Msg)
				{
					return;
				}
			}

			// A Tab press moves focus among the siblings of the container's active control,
			// backwards when Shift is held. The message is then marked handled so base processing
			// does not see it. If there is no active control or it has no parent, the key goes to
			// base.
			if (0x100 == msg.Msg && 9 == msg.WParam.ToInt64()) // WM_KEYDOWN && VK_TAB == VirtualKey
			{
				IContainerControl containerControl = GetContainerControl();
				Control ac = containerControl != null ? containerControl.ActiveControl : null;
				if (ac != null && ac.Parent != null)
				{
					ac.Parent.SelectNextControl(ac, !Keys.Shift.Equals(ModifierKeys), true, true, true);
					msg.Result = new IntPtr(0);
					return;
				}
			}

			base.WndProc(ref msg);

			// The dialog code is read after base processing so the base flags are kept and only
			// extended. This lets the dialog manager hand arrow and character keys to this control
			// instead of using them for navigation.
			if (0x87 == msg.Msg) // WM_GETDLGCODE
			{
				msg.Result = new IntPtr(0x5 | msg.Result.ToInt32()); // DLGC_WANTARROWS | DLGC_WANTCHARS
			}
		}

		/// <summary>
		/// Setting this to true records the container's active control, and setting it back to
		/// false refocuses that control and forgets it. Repeating the current value returns at
		/// once, so a nested set cannot overwrite the saved control.
		/// </summary>
		protected bool ProcessingEvent
		{
			get
			{
				return _processingEvent;
			}

			set
			{
				if (_processingEvent == value)
				{
					return;
				}

				if (value)
				{
					IContainerControl containerControl = GetContainerControl();
					_focusedCtl = containerControl != null ? containerControl.ActiveControl : null;
				}
				else if (_focusedCtl != null)
				{
					_focusedCtl.Focus();
					_focusedCtl = null;
				}

				_processingEvent = value;
			}
		}

		/// <summary>
		/// Changes only while Redraw is true; setting true invalidates, and OnPaint sets false when
		/// it finishes. Requests made while Redraw is false are dropped, so callers such as
		/// ExpandNode set the flag again after restoring Redraw.
		/// </summary>
		internal virtual bool DirtyView
		{
			get
			{
				return _dirtyView;
			}

			set
			{
				if (Redraw && _dirtyView != value)
				{
					_dirtyView = value;
					if (value)
					{
						Invalidate();
					}
				}
			}
		}

		/// <summary>
		/// Passes the flag to VisibleNodes, which rebuilds the next time it is read. Every
		/// assignment, even false, also recomputes the scrollbars, because the row count and scroll
		/// range may have changed.
		/// </summary>
		internal virtual bool DirtyVisibleNodes
		{
			get
			{
				return _visibleNodes.IsDirty;
			}

			set
			{
				_visibleNodes.IsDirty = value;

				UpdateScrollBars();
				if (value)
				{
					Invalidate();
				}
			}
		}

		[Browsable(true)]
		[DefaultValue(true)]
		[Category("Behavior")]
		public override bool AllowDrop
		{
			get
			{
				return base.AllowDrop;
			}

			set
			{
				base.AllowDrop = value;
			}
		}

		[Browsable(true)]
		[DefaultValue(XPStyle.System)]
		[Category("Appearance")]
		[Description("Indicate whether list view control uses XP-like appearance and if so what xp-style will be used.")]
		public virtual XPStyle Appearance
		{
			get
			{
				return _activeStyle.Name;
			}

			set
			{
				// The branch runs only when SetStyle reports that the style changed.
				// LVGlobals.GrayStyle is set through the class name, so it is shared by every
				// view, and the view that last changed its appearance decides its value.
				if (_activeStyle.SetStyle(value))
				{
					LVGlobals.GrayStyle = value == XPStyle.GradientGray;
					if (Redraw)
					{
						DirtyView = true;
						_verSB.Invalidate();
						_horSB.Invalidate();
					}
				}
			}
		}

		/// <summary>
		/// The WinForms designer finds ShouldSerializeX/ResetX pairs by name. These decide whether
		/// a property without a constant DefaultValue is written to designer code and what Reset
		/// restores.
		/// </summary>
		private bool ShouldSerializeAppearance()
		{
			return _activeStyle.Name != XPStyle.System;
		}

		private void ResetAppearance()
		{
			_activeStyle.SetStyle(XPStyle.System);
			DirtyView = true;
			InvalidateIfRedraw();
		}

		[Browsable(true)]
		[DefaultValue(XPStyle.Standard)]
		[Category("Appearance")]
		[Description("Takes the place when XPStyle.System is set and used but OS doesn't support theming or user has visual-styles turned off.")]
		public virtual XPStyle AppearanceFallback
		{
			get
			{
				return _appearFallback;
			}

			set
			{
				if (_appearFallback != value)
				{
					_appearFallback = value;
					// The fallback reaches the live style only while the System style is selected.
					// Otherwise it is just stored for later.
					if (_activeStyle.Name == XPStyle.System)
					{
						_activeStyle.FallbackStyle = value;
					}

					if (Redraw)
					{
						DirtyView = true;
						_verSB.Invalidate();
						_horSB.Invalidate();
					}
				}
			}
		}

		internal VisualStyle ActiveStyle
		{
			get { return _activeStyle; }
		}

		[Browsable(true)]
		[DefaultValue(true)]
		[Category("Appearance")]
		[Description("Indicate whether tooltips are displayed in ListControls.")]
		public virtual bool AllowTooltips
		{
			get
			{
				return _allowTooltips;
			}

			set
			{
				_allowTooltips = value;
			}
		}

		[Browsable(true)]
		[DefaultValue(5000)]
		[Category("Appearance")]
		[Description("Represents the time interval for which the tooltip is shown.")]
		public int TooltipDuration
		{
			get
			{
				return _toolTipNode.AutoPopDelay;
			}

			set
			{
				_toolTipNode.AutoPopDelay = value;
			}
		}

		protected IToolTip ToolTipNode
		{
			get { return _toolTipNode; }
		}

		[Browsable(true)]
		[DefaultValue(BorderStyle.FixedSingle)]
		[Category("Appearance")]
		[Description("Sets style of border's ListControl.")]
		public virtual BorderStyle BorderStyle
		{
			get
			{
				return _activeBorder.Name;
			}

			set
			{
				// The border width is subtracted in WorkingRectangle, so a change moves the
				// scrollbars and rows as well as the outline. That is why scrollbars are updated
				// before the repaint.
				if (_activeBorder.SetBorder(value))
				{
					DirtyView = true;
					UpdateScrollBars();
					InvalidateIfRedraw();
				}
			}
		}

		[Browsable(true)]
		[Category("Appearance")]
		[Description("Represents the color of the control border. This property is only valid if BorderStyle equals BorderStyle.FixedSingle")]
		public virtual Color BorderColor
		{
			get
			{
				return _activeBorder.LineColor;
			}

			set
			{
				if (_activeBorder.LineColor != value)
				{
					_activeBorder.LineColor = value;
					DirtyView = true;
					InvalidateIfRedraw();
				}
			}
		}

		private bool ShouldSerializeBorderColor()
		{
			return _activeBorder.LineColor != _activeBorder.DefaultLineColor;
		}

		private void ResetBorderColor()
		{
			_activeBorder.LineColor = _activeBorder.DefaultLineColor;
		}

		protected internal Border ActiveBorder
		{
			get { return _activeBorder; }
		}

		[Browsable(true)]
		[DefaultValue(true)]
		[Category("Caption")]
		[Description("Indicate whether caption bar is displayed.")]
		public virtual bool Caption
		{
			get
			{
				return _caption.IsVisible;
			}

			set
			{
				if (_caption.IsVisible != value)
				{
					// The caption's height shifts WorkingRectangle down, so all row positions
					// change. DirtyVisibleNodes rebuilds the rows and updates the scrollbars in
					// one step.
					_caption.IsVisible = value;
					DirtyVisibleNodes = true;
					InvalidateIfRedraw();
				}
			}
		}

		[Browsable(true)]
		[Category("Caption")]
		[Description("Sets or gets background color of caption bar, if control is focused.")]
		public Color CaptionBackColor
		{
			get
			{
				return _caption.BackColor;
			}

			set
			{
				_caption.BackColor = value;
				InvalidateIfRedraw();
			}
		}

		private bool ShouldSerializeCaptionBackColor()
		{
			return _caption.BackColor != ListViewDefaults.CaptionBrush.Color;
		}

		private void ResetCaptionBackColor()
		{
			_caption.BackColor = ListViewDefaults.CaptionBrush.Color;
			DirtyView = true;
			InvalidateIfRedraw();
		}

		[Browsable(true)]
		[Category("Caption")]
		[Description("Sets or gets color of caption bar text, if control is focused.")]
		public Color CaptionTextColor
		{
			get
			{
				return _caption.TextColor;
			}

			set
			{
				_caption.TextColor = value;
				InvalidateIfRedraw();
			}
		}

		private bool ShouldSerializeCaptionTextColor()
		{
			return _caption.TextColor != ListViewDefaults.CaptionFontBrush.Color;
		}

		private void ResetCaptionTextColor()
		{
			_caption.TextColor = ListViewDefaults.CaptionFontBrush.Color;
		}

		[Browsable(true)]
		[Category("Caption")]
		[Description("Sets or gets font of caption bar.")]
		public Font CaptionFont
		{
			get
			{
				return _caption.Font;
			}

			set
			{
				_caption.Font = value;
				InvalidateIfRedraw();
			}
		}

		private bool ShouldSerializeCaptionFont()
		{
			return (_caption.Font != ListViewDefaults.CaptionFont);
		}

		private void ResetCaptionFont()
		{
			_caption.Font = ListViewDefaults.CaptionFont;
		}

		[Browsable(true)]
		[DefaultValue(20)]
		[Category("Caption")]
		[Description("Sets or gets height of caption bar in pixels.")]
		public int CaptionHeight
		{
			get
			{
				return _caption.Height;
			}

			set
			{
				_caption.Height = value; // must be called before DirtyView
				DirtyView = true;
				InvalidateIfRedraw();
			}
		}

		[Browsable(true)]
		[DefaultValue("ListView Caption")]
		[Category("Caption")]
		[Description("Sets or gets text of caption bar.")]
		public string CaptionText
		{
			get
			{
				return _caption.Text;
			}

			set
			{
				_caption.Text = value;
				InvalidateIfRedraw();
			}
		}

		[Browsable(true)]
		[DefaultValue(-1)]
		[Category("Caption")]
		[Description("Gets or sets the index of caption icon in IconImageList.")]
		public int CaptionIconIndex
		{
			get
			{
				return _caption.IconIndex;
			}

			set
			{
				_caption.IconIndex = value;
				InvalidateIfRedraw();
			}
		}

		internal Caption CaptionControl
		{
			get { return _caption; }
		}

		[Browsable(true)]
		[DefaultValue(true)]
		[Category("Misc")]
		[Description("Indicate whether vertical scrollbar will be displayed.")]
		public virtual bool VerticalScrollBar
		{
			get
			{
				return _showVerticalSB;
			}

			set
			{
				// When false, the vertical scrollbar stays hidden even if the rows overflow.
				// UpdateScrollBars checks this flag before IsNeedToScroll.
				if (_showVerticalSB != value)
				{
					_showVerticalSB = value;
					UpdateScrollBars();
					InvalidateIfRedraw();
				}
			}
		}

		[Browsable(true)]
		[DefaultValue(true)]
		[Category("Misc")]
		[Description("Indicate whether horizontal scrollbar will be displayed.")]
		public bool HorizontalScrollBar
		{
			get
			{
				return _showHorizontalSB;
			}

			set
			{
				if (_showHorizontalSB != value)
				{
					_showHorizontalSB = value;
					DirtyView = true;
					UpdateScrollBars();
					InvalidateIfRedraw();
				}
			}
		}

		internal Scrollbar HorSB
		{
			get { return _horSB; }
		}

		internal Scrollbar VerSB
		{
			get { return _verSB; }
		}

		[Browsable(true)]
		[DefaultValue(false)]
		[Category("Selection & Cursor")]
		[Description("Indicate whether selection mark is over entire row.")]
		public virtual bool FullRowSelect
		{
			get
			{
				return _fullRowSelect;
			}

			set
			{
				if (_fullRowSelect != value)
				{
					_fullRowSelect = value;
					InvalidateIfRedraw();
				}
			}
		}

		[Browsable(true)]
		[DefaultValue(SelectionMode.One)]
		[Category("Selection & Cursor")]
		[Description("Specifies the selection behavior of a ListView control.")]
		public SelectionMode SelectionMode
		{
			get
			{
				return _selectionMode;
			}

			set
			{
				if (_selectionMode != value)
				{
					_selectionMode = value;
					if (_document != null)
					{
						// Narrowing the mode trims the existing selection straight away. None
						// clears every selection and the active marker. One keeps only the active
						// node when more than one is selected: with three nodes selected and the
						// second active, only the second stays selected.
						ITreeNodeCollection selection = _document.GetSelection();
						if (selection.Count > 0)
						{
							if (SelectionMode.None == _selectionMode)
							{
								selection.Selected = false;
								ActivateNode(null, -1);
								InvalidateIfRedraw();
							}
							else if (SelectionMode.One == _selectionMode && selection.Count > 1)
							{
								// Active node invalidated first by SelectNodes(... true) in TreeNode.PerformSelect 
								// Then we can reach it only this way
								ITreeNode activeNode = ActiveNode;
								if (activeNode != null)
								{
									selection.Selected = false;
									SelectNode(activeNode, ActiveColumnID, false);
									InvalidateIfRedraw();
								}
							}
						}
					}
				}
			}
		}

		[Browsable(true)]
		[Category("Selection & Cursor")]
		[Description("Sets or gets background color of selection mark.")]
		public virtual Color SelectionColor
		{
			get
			{
				return _activeStyle.SelectionColor;
			}

			set
			{
				if (_activeStyle.SelectionColor != value)
				{
					_activeStyle.SelectionColor = value;
					InvalidateIfRedraw();
				}
			}
		}

		private bool ShouldSerializeSelectionColor()
		{
			return _activeStyle.SelectionColor != AbstractVisualStyle.SelectionBrush.Color;
		}

		private void ResetSelectionColor()
		{
			_activeStyle.SelectionColor = AbstractVisualStyle.SelectionBrush.Color;
		}

		public QuickSearch QuickSearch
		{
			get { return _quickSearch ?? (_quickSearch = new QuickSearch(this)); }
		}

		public bool SelectParentOnCollapse
		{
			get { return _selectParentOnCollapse; }
			set { _selectParentOnCollapse = value; }
		}

		[Browsable(true)]
		[DefaultValue(DashStyle.Solid)]
		[Category("Selection & Cursor")]
		[Description("Sets or gets style of cursor mark.")]
		public virtual DashStyle CursorStyle
		{
			get
			{
				return _activeStyle.FocusPenDashStyle;
			}

			set
			{
				if (_activeStyle.FocusPenDashStyle != value)
				{
					_activeStyle.FocusPenDashStyle = value;
					InvalidateIfRedraw();
				}
			}
		}

		[Browsable(true)]
		[Category("Selection & Cursor")]
		[Description("Sets or gets style of cursor mark.")]
		public virtual Color CursorColor
		{
			get
			{
				return _activeStyle.FocusPenColor;
			}

			set
			{
				if (_activeStyle.FocusPenColor != value)
				{
					_activeStyle.FocusPenColor = value;
					InvalidateIfRedraw();
				}
			}
		}

		private bool ShouldSerializeCursorColor()
		{
			return false;
		}

		private void ResetCursorColor()
		{
		}

		[Browsable(true)]
		[Category("Misc")]
		[Description("Sets or gets common font for all nodes in view.")]
		public virtual Font ItemFont
		{
			get
			{
				return _activeStyle.Font;
			}

			set
			{
				if (_activeStyle.Font != value)
				{
					// The old height is read before the font is replaced. That way the row height
					// is recomputed only when AutoFitRow is on and the pixel height really
					// changed; for example, going from 13 to 16 gives rows of 20. Setting
					// RowHeight by hand turns AutoFitRow off, and font changes then leave rows
					// alone.
					int currentFontHeight = _activeStyle.Font.Height;
					_activeStyle.Font = value;

					if (_autoFitRow)
					{
						if (currentFontHeight != _activeStyle.Font.Height)
						{
							_rowHeight = _activeStyle.Font.Height + 4;
							DirtyView = true;
							UpdateScrollBars();
						}
					}

					InvalidateIfRedraw();
				}
			}
		}

		protected bool ShouldSerializeItemFont()
		{
			return _activeStyle.Font != AbstractVisualStyle.ViewFont;
		}

		protected void ResetItemFont()
		{
			_activeStyle.Font = AbstractVisualStyle.ViewFont;
		}

		// Color of node's font(both for parent and child nodes). 
		[Browsable(true)]
		[Category("Misc")]
		[Description("Sets or gets common color for all not selected nodes in view.")]
		public virtual Color ItemFontColor
		{
			get
			{
				return _activeStyle.ItemBrushColor;
			}

			set
			{
				if (_activeStyle.ItemBrushColor != value)
				{
					_activeStyle.ItemBrushColor = value;
					InvalidateIfRedraw();
				}
			}
		}

		private bool ShouldSerializeItemFontColor()
		{
			return _activeStyle.ItemBrushColor != AbstractVisualStyle.ItemFontBrush.Color;
		}

		private void ResetItemFontColor()
		{
			_activeStyle.ItemBrushColor = AbstractVisualStyle.ItemFontBrush.Color;
		}

		[Browsable(true)]
		[Category("Misc")]
		[Description("Sets or gets common color for all nodes in view, which are selected.")]
		public virtual Color ItemFontColorSelected
		{
			get
			{
				return _activeStyle.ItemBrushColorSelected;
			}

			set
			{
				if (_activeStyle.ItemBrushColorSelected != value)
				{
					_activeStyle.ItemBrushColorSelected = value;
					InvalidateIfRedraw();
				}
			}
		}

		private bool ShouldSerializeItemFontColorSelected()
		{
			return _activeStyle.ItemBrushColorSelected != AbstractVisualStyle.ItemFontBrushSelected.Color;
		}

		private void ResetItemFontColorSelected()
		{
			_activeStyle.ItemBrushColorSelected = AbstractVisualStyle.ItemFontBrushSelected.Color;
		}

		[Browsable(true)]
		[Category("Misc")]
		[Description("Sets or gets color used to draw background of disabled node.")]
		public Color DisabledItemBackgroundColor
		{
			get
			{
				return _activeStyle.BackColorDisabled;
			}

			set
			{
				if (_activeStyle.BackColorDisabled != value)
				{
					_activeStyle.BackColorDisabled = value;
					InvalidateIfRedraw();
				}
			}
		}

		private bool ShouldSerializeDisabledItemBackgroundColor()
		{
			return _activeStyle.ItemBrushColorDisabled != AbstractVisualStyle.ItemFontBrushDisabled.Color;
		}

		private void ResetDisabledItemBackgroundColor()
		{
			_activeStyle.ItemBrushColorDisabled = AbstractVisualStyle.ItemFontBrushDisabled.Color;
		}

		[DefaultValue(RowLinesMode.None)]
		[Browsable(true)]
		[Category("Misc")]
		[Description("Indicates the drawing mode of row lines.")]
		public RowLinesMode RowLinesMode
		{
			get
			{
				return _rowLinesMode;
			}

			set
			{
				_rowLinesMode = value;

				DirtyView = true;
				InvalidateIfRedraw();
			}
		}

		[Browsable(true)]
		[Category("Misc")]
		[Description("Sets or gets color of RowLines.")]
		public Color RowLinesColor
		{
			get
			{
				return _activeStyle.RowLinesColor;
			}

			set
			{
				if (_activeStyle.RowLinesColor != value)
				{
					_activeStyle.RowLinesColor = value;
					InvalidateIfRedraw();
				}
			}
		}

		private bool ShouldSerializeRowLinesColor()
		{
			return _activeStyle.RowLinesColor != AbstractVisualStyle.ViewRowLinesColor;
		}

		private void ResetRowLinesColor()
		{
			_activeStyle.RowLinesColor = AbstractVisualStyle.ViewRowLinesColor;
		}

		[Browsable(true)]
		[Category("Misc")]
		[Description("Sets or gets width of RowLines.")]
		public int RowLinesWidth
		{
			get
			{
				// Reports 0 while row lines are off, so ItemHeight and every row pitch drop the
				// gap. The stored width is kept for when lines come back on.
				if (RowLinesMode.None == _rowLinesMode)
				{
					return 0;
				}

				return _activeStyle.RowLinesWidth;
			}

			set
			{
				// Values of zero or less are ignored without an error, unlike RowHeight and
				// Indent, which throw.
				if ((value != _activeStyle.RowLinesWidth) && (value > 0))
				{
					_activeStyle.RowLinesWidth = value;
					DirtyView = true;
					InvalidateIfRedraw();
				}
			}
		}

		private bool ShouldSerializeRowLinesWidth()
		{
			return _activeStyle.RowLinesWidth != 1;
		}

		private void ResetRowLinesWidth()
		{
			_activeStyle.RowLinesWidth = 1;
		}

		[Browsable(true)]
		[DefaultValue(true)]
		[Category("Misc")]
		[Description("Indicate whether height of row will be calculated from current font of nodes.")]
		public virtual bool AutoFitRow
		{
			get
			{
				return _autoFitRow;
			}

			set
			{
				if (_autoFitRow != value)
				{
					_autoFitRow = value;
					InvalidateIfRedraw();
				}
			}
		}

		[Browsable(true)]
		[DefaultValue(17)]
		[Category("Misc")]
		[Description("Sets or gets height of rows.")]
		public virtual int RowHeight
		{
			get
			{
				return _rowHeight;
			}

			set
			{
				// Zero is rejected as well as negative values. Any accepted value turns AutoFitRow
				// off, so later font changes no longer resize rows.
				if (value <= 0)
				{
					throw new ArgumentOutOfRangeException("value", "Row height cannot be negative.");
				}

				_rowHeight = value;
				_autoFitRow = false;
				DirtyView = true;
				InvalidateIfRedraw();
			}
		}

		[Browsable(true)]
		[DefaultValue(19)]
		[Category("Misc")]
		[Description("Sets or gets the indentation width of child nodes in pixels.")]
		public virtual int Indent
		{
			get
			{
				return _indent;
			}

			set
			{
				// Zero is accepted and places child rows at the same x as their parents.
				if (value < 0)
				{
					throw new ArgumentOutOfRangeException("value", "Indent cannot be negative.");
				}

				_indent = value;
				DirtyView = true;
				InvalidateIfRedraw();
			}
		}

		[Browsable(true)]
		[DefaultValue(0)]
		[Category("Misc")]
		[Description("Sets or gets the initial indentation width of root nodes in pixels.")]
		public virtual int InitialIndent
		{
			get
			{
				return _rootIndent;
			}

			set
			{
				if (value < 0)
				{
					throw new ArgumentOutOfRangeException("value", "InitialIndent cannot be negative.");
				}

				if (_rootIndent != value)
				{
					_rootIndent = value;
					DirtyView = true;
					InvalidateIfRedraw();
				}
			}
		}

		[Browsable(true)]
		[DefaultValue(false)]
		[Category("Misc")]
		[Description("Indicates whether lines are displayed between sibling nodes and between parent and child nodes.")]
		public virtual bool TreeLines
		{
			get
			{
				return _treeLines;
			}

			set
			{
				if (_treeLines != value)
				{
					_treeLines = value;
					InvalidateIfRedraw();
				}
			}
		}

		[Browsable(true)]
		[Category("Misc")]
		[Description("Sets or gets the color of tree lines.")]
		public virtual Color TreeLinesColor
		{
			get
			{
				return _activeStyle.TreeLinesColor;
			}

			set
			{
				if (_activeStyle.TreeLinesColor != value)
				{
					_activeStyle.TreeLinesColor = value;
					InvalidateIfRedraw();
				}
			}
		}

		private bool ShouldSerializeTreeLinesColor()
		{
			Color tlc = _activeStyle.TreeLinesColor;
			Color vtlc = AbstractVisualStyle.ViewTreeLinesColor;
			return ((tlc.A != vtlc.A) || (tlc.R != vtlc.R) || (tlc.G != vtlc.G) || (tlc.B != vtlc.B));
		}

		private void ResetTreeLinesColor()
		{
			_activeStyle.TreeLinesColor = AbstractVisualStyle.ViewTreeLinesColor;
		}

		[Browsable(true)]
		[DefaultValue(true)]
		[Category("Misc")]
		[Description("Indicate whether tree lines will be displayd laso for root nodes.")]
		public virtual bool TreeLinesForRootItem
		{
			get
			{
				return _treeLinesForRootItem;
			}

			set
			{
				if (_treeLinesForRootItem != value)
				{
					_treeLinesForRootItem = value;
					DirtyView = true;
					InvalidateIfRedraw();
				}
			}
		}

		[Browsable(true)]
		[DefaultValue(false)]
		[Category("Misc")]
		[Description("Shows or hides check boxes beside nodes.")]
		public virtual bool CheckBoxes
		{
			get
			{
				return _checkBoxes;
			}

			set
			{
				_checkBoxes = value;
				DirtyView = true;
				InvalidateIfRedraw();
			}
		}

		[Browsable(true)]
		[Category("Misc")]
		[Description("The image list control, from which node images are taken.")]
		public virtual ImageList IconImageList
		{
			get
			{
				return _imgListIcons;
			}

			set
			{
				// The images are copied one by one into the private list, so the getter returns
				// that private list and not the assigned one. Assigning null just empties it.
				_imgListIcons.Images.Clear();

				if (value != null)
				{
					foreach (Image value1 in value.Images)
					{
						_imgListIcons.Images.Add(value1);
					}
				}

				InvalidateIfRedraw();
			}
		}

		[Browsable(true)]
		[DefaultValue(true)]
		[Category("Misc")]
		[Description("Using of IconImageList can be disabled when set to false.")]
		public virtual bool ShowNodeIcon
		{
			get
			{
				return _showNodeIcon;
			}

			set
			{
				if (_showNodeIcon != value)
				{
					_showNodeIcon = value;
					InvalidateIfRedraw();
				}
			}
		}

		[Browsable(false)]
		[DefaultValue(null)]
		public virtual IListBaseDocument UsedDocument
		{
			get
			{
				return _document;
			}

			set
			{
				if (_document != value)
				{
					// Any error overlay from the old document is removed first. The old
					// subscription is also dropped before the new one is added, so only one
					// VisibleCountChanged handler is ever attached.
					RemoveError();

					if (_document != null)
					{
						_document.DetachView(this);
						_document.VisibleCountChanged -= Document_VisibleCountChanged;
					}

					// The value is cast with as, so a document that is not a ListDocBase leaves
					// the view with no document at all.
					var ld = value as ListDocBase;
					_document = ld;
					if (_document != null)
					{
						_document.AttachView(this);
						_document.VisibleCountChanged += Document_VisibleCountChanged;
					}

					DirtyVisibleNodes = true;
					UpdateScrollBars();
				}
			}
		}

		internal ListDocBase Document
		{
			get { return _document; }
			// This setter replaces the field directly: it does not attach, detach or subscribe to
			// events the way UsedDocument does.
			set { _document = value; }
		}

		[Browsable(false)]
		public DocViewRelation DocumentUsage
		{
			get { return DocViewRelation.DocIsShared; }
		}

		[Browsable(true)]
		[DefaultValue(false)]
		[Category("Misc")]
		[Description("Determines whether nodes are drawn in inverse hierarchical order (leaves first and then parent nodes).")]
		public bool InvertHierarchy
		{
			get
			{
				return _inverseOrder;
			}

			set
			{
				if (value != _inverseOrder)
				{
					_inverseOrder = value;
					DirtyView = true;
					// Each toggle, on or off, also moves the document's sort order along: None
					// becomes Descending and Descending becomes Ascending. An Ascending order
					// stays as it is.
					if (_document != null)
					{
						if (_document.SortingOrder == SortOrder.None)
						{
							_document.SortingOrder = SortOrder.Descending;
						}
						else if (_document.SortingOrder == SortOrder.Descending)
						{
							_document.SortingOrder = SortOrder.Ascending;
						}
					}

					InvalidateIfRedraw();
				}
			}
		}

		[Browsable(false)]
		[DefaultValue(null)]
		public ITreeNode FirstVisibleNode
		{
			set
			{
				if (value != null)
				{
					// The node's index is counted from the document root. The scroll runs with
					// ignoreVisibility, so the node is moved to the top even if it is already on
					// screen. Assigning null does nothing.
					int visIndex = ((TreeNode)value).GetVisibleIndex((Node)_document.RootNode, _inverseOrder);
					UpdateScrollBars();
					ScrollToNode((TreeNode)value, visIndex, true, true);
				}
			}

			get
			{
				return _visibleNodes.FirstNode;
			}
		}

		internal virtual bool IsResizingColumn
		{
			get { return false; }
		}

		protected override Size DefaultSize
		{
			get
			{
				return ListViewDefaults.ListViewSize;
			}
		}

		protected VisibleNodes VNodes
		{
			get { return _visibleNodes; }
		}

		internal bool DragDisable
		{
			get { return _dragDisable; }
			set { _dragDisable = value; }
		}

		internal MouseButtons LastMouseDown
		{
			get { return _lastMouseDown; }
		}

		internal Point LastClickLocation
		{
			get { return _lastClickLocation; }
		}

		internal BlinkTimer ErrorTimer
		{
			get { return _errorsTimer ?? (_errorsTimer = new BlinkTimer(this)); }
		}

		protected override void OnPaint(PaintEventArgs pe)
		{
			// Painting stops while Redraw is false. It also stops when the region to repaint lies
			// wholly outside the working rectangle.
			if (!Redraw)
			{
				return;
			}

			if (!pe.Graphics.VisibleClipBounds.IntersectsWith(WorkingRectangle))
			{
				return;
			}

			Graphics g = pe.Graphics;
			_activeStyle.DrawBackground(g, this);

			// When both scrollbars show, the square where they meet belongs to neither, so it is
			// filled with the system control colour.
			if (IsVerticalSBShown && IsHorizontalSBShown)
			{
				g.FillRectangle(SystemBrushes.Control, _verSB.Left, _horSB.Top, _verSB.Width, _horSB.Height);
			}

			_activeBorder.Draw(g, ClientRectangle, false);
			_caption.Draw(g);

			// Background, border and caption are drawn even in design mode or with no document.
			// Node content needs a live document.
			if (DesignMode || _document == null)
			{
				return;
			}

			// GetLVGraphics clips to WorkingRectangle, so the rows cannot paint over the caption,
			// border or scrollbars. The error text and nodes go down first, and the row lines and
			// tree lines are drawn over them.
			g = GetLVGraphics(g);
			DrawError(g);
			DrawVisibleNodes(g);
			DrawRowLines(g);
			DrawTreeLines(g);

			DirtyView = false;
		}

		private void DrawTreeLines(Graphics g)
		{
			if (!TreeLines)
			{
				return;
			}

			// Vertical segments span ItemHeight, which includes the row-line gap, so they join
			// across rows. The centre x is the middle of the plus/minus glyph minus one pixel; a
			// 9-pixel glyph gives left + 3.
			int itemHeight = _rowHeight + _activeStyle.RowLinesWidth;
			int tlImgWidth = _visibleNodes.PlusMinusImageSize.Width;
			int offsetFromCenter = (_rowHeight - tlImgWidth) / 2;

			foreach (VisibleNode vn in _visibleNodes)
			{
				if (!TreeLinesForRootItem && vn.Node.Parent.Level == -1)
				{
					continue;
				}

				int midX = vn.Rect.Left + tlImgWidth / 2 - 1;
				int y = vn.Rect.Top;

				// Bit i of Lines is set when the ancestor at depth i has a later visible sibling,
				// so a pass-through line runs in that depth's column. For a level-2 node with
				// Indent 19, bit 0 is drawn at midX - 38 and bit 1 at midX - 19. The last bit is
				// handled separately below.
				for (int i = 0; i < vn.Lines.Count - 1; i++)
				{
					if (vn.Lines[i])
					{
						int lineId = vn.Lines.Count - i - 1;
						_activeStyle.DrawTreeLine(g, midX - lineId * _indent, y, midX - lineId * _indent, y + itemHeight);
					}
				}

				if (vn.Lines[vn.Lines.Count - 1])
				{
					if (vn.Node.IsParent)
					{
						bool drawUp = true;

						// In inverse order parents follow their children. The segment above a
						// parent's glyph is drawn only when the next visible node is at the same
						// level.
						if (_inverseOrder)
						{
							INode checkNode = vn.Node.GetNextNode(true, true);
							if ((checkNode == null) || (checkNode.Level != vn.Node.Level))
							{
								drawUp = false;
							}
						}

						if (drawUp)
						{
							// The segments stop just short of the glyph box and restart just after
							// it. With row 17 and glyph 9, offsetFromCenter is 4: the upper piece
							// ends at y + 6 and the lower starts at y + 9.
							_activeStyle.DrawTreeLine(g, midX, y, midX, y + offsetFromCenter + 2);
						}

						_activeStyle.DrawTreeLine(g, midX, y + _rowHeight - offsetFromCenter - 4, midX, y + itemHeight);

						// This short stub in the children's column links the parent to its first
						// child: upward in inverse order, where the children sit above, and
						// downward through the row-line gap otherwise.
						if (_inverseOrder)
						{
							_activeStyle.DrawTreeLine(g, midX + _indent, y + offsetFromCenter, midX + _indent, y);
						}
						else
						{
							int temp = y + _rowHeight - offsetFromCenter;
							_activeStyle.DrawTreeLine(g, midX + _indent, temp, midX + _indent, temp + offsetFromCenter + _activeStyle.RowLinesWidth);
						}
					}
					else
					{
						if (_inverseOrder)
						{
							_activeStyle.DrawTreeLine(g, midX, y, midX, y + _rowHeight / 2);
						}
						else
						{
							_activeStyle.DrawTreeLine(g, midX, y, midX, y + itemHeight);
						}
					}
				}

				// offset is the indentation beyond one level between a node and its parent; it is
				// 0 for direct children, including root items whose parent level is -1. The
				// horizontal connector starts from the parent's column at midX - offset.
				int offset = (vn.Node.Level - vn.Node.Parent.Level - 1) * _indent;
				if (vn.Node.IsParent)
				{
					if (offset != 0)
					{
						_activeStyle.DrawTreeLine(g, midX - offset, y + _rowHeight / 2, vn.Rect.Left + 2, y + _rowHeight / 2);

						if (_inverseOrder)
						{
							_activeStyle.DrawTreeLine(g, midX - offset, y + _rowHeight / 2, midX - offset, y + itemHeight);
						}
						else
						{
							_activeStyle.DrawTreeLine(g, midX - offset, y, midX - offset, y + _rowHeight / 2);
						}
					}
				}
				else
				{
					// A leaf gets a horizontal tick at mid-row out to half an indent past the
					// centre. Then a half-row vertical piece runs toward its parent: up normally,
					// and down in inverse order.
					_activeStyle.DrawTreeLine(g, midX - offset, y + _rowHeight / 2, midX + _indent / 2, y + _rowHeight / 2);
					if (_inverseOrder)
					{
						_activeStyle.DrawTreeLine(g, midX - offset, y + _rowHeight / 2, midX - offset, y + itemHeight);
					}
					else
					{
						_activeStyle.DrawTreeLine(g, midX - offset, y, midX - offset, y + _rowHeight / 2);
					}
				}
			}
		}

		private void DrawRowLines(Graphics g)
		{
			// Only the Node and Full modes are drawn here; None and Columns return at once.
			if ((RowLinesMode.None == _rowLinesMode) || (RowLinesMode.Columns == _rowLinesMode))
			{
				return;
			}

			VisibleNode prevVn = null;
			int level1 = WorkingRectangle.Left;
			foreach (VisibleNode vn in _visibleNodes)
			{
				switch (_rowLinesMode)
				{
					case RowLinesMode.Node:
						level1 = vn.TextX;
						break;
					case RowLinesMode.Columns:
						level1 = OutlineWidth;
						break;
					case RowLinesMode.Full:
						level1 = (int)g.ClipBounds.Left;
						break;
				}

				Rectangle nodeRect = vn.Rect;
				DrawInfo dInfo = new DrawInfo(this, vn.Node);
				// Each row gets a horizontal line along its bottom pixel. It starts at the text
				// start (Node mode) or at the left clip edge (Full mode) and runs to the outline's
				// right edge, allowing for the horizontal scroll offset.
				_activeStyle.DrawRowLine(g, dInfo, new Rectangle(level1, nodeRect.Bottom - 1, OutlineWidth - level1 - _horSB.Position, 0));

				// In Node mode, when a row is shallower than the one before it, an extra top
				// segment reaches back toward the previous row's text start. This closes the step
				// between the two outlines.
				if ((RowLinesMode.Node == _rowLinesMode) && (prevVn != null) && (prevVn.Node.Level > vn.Node.Level))
				{
					_activeStyle.DrawRowLine(g, dInfo, new Rectangle(level1 - RowLinesWidth + 1, nodeRect.Top - RowLinesWidth - 1, prevVn.TextX, 0));
				}

				if (RowLinesMode.Node == _rowLinesMode)
				{
					// Node mode also draws a vertical line at the left of each row's text. With a
					// 1-pixel line it is shifted one pixel left so it lands in the gap that
					// VisibleNode.Create adds to TextX.
					int temp = (1 == _activeStyle.RowLinesWidth) ? 1 : 0;
					_activeStyle.DrawRowLine(g, dInfo, new Rectangle(level1 - temp, nodeRect.Top, 0, _rowHeight));
				}

				prevVn = vn;
			}
		}

		private void DrawVisibleNodes(Graphics g)
		{
			if (!IsOutlineVisible)
			{
				return;
			}

			foreach (VisibleNode vn in _visibleNodes)
			{
				DrawVisibleNode(g, vn);
			}
		}

		private void DrawVisibleNode(Graphics g, VisibleNode visibleNode)
		{
			int treeOutlineRight = OutlineWidth;
			Rectangle nodeRect = visibleNode.Rect;
			TreeNode node = (TreeNode)visibleNode.Node;

			// The background rectangle is widened back to the working area's left edge and grown
			// by the row-line width. That way selection and disabled colouring cover the
			// indentation too.
			Rectangle unindented = nodeRect;
			unindented.Height += _activeStyle.RowLinesWidth;
			unindented.Width += unindented.Left - WorkingRectangle.X;
			unindented.X = WorkingRectangle.X;
			_activeStyle.DrawBackground(g, new DrawInfo(this, node), unindented);

			int left = nodeRect.Left;
			int top = nodeRect.Top;

			// The row is laid out from left to right as glyph, checkbox, icon and text. Each piece
			// is clipped at the outline's right edge, and drawing stops as soon as nothing more
			// fits.
			if (left > treeOutlineRight)
			{
				return;
			}

			if (!SimpleMode)
			{
				if (TreeLinesForRootItem || node.Level != 0)
				{
					Image img = _visibleNodes.GetImage((node.Opened) ? PlusMinus.Minus : PlusMinus.Plus);
					// cutOut is the glyph width limited to the space left. With the outline's
					// right at 100, left at 95 and a 9-pixel glyph, only 5 pixels are drawn, left
					// becomes 100, and the method returns before the checkbox. left is advanced
					// for leaves too, so their text lines up with their parents'.
					int cutOut = Math.Min(Math.Max(0, treeOutlineRight - left), img.Width);
					if (node.IsParent && cutOut > 0)
					{
						int offsetFromTop = top + (_rowHeight - img.Height) / 2;
						Rectangle plmImgRect = new Rectangle(left, offsetFromTop, cutOut, img.Height);

						using (ImageAttributes imgAttr = new ImageAttributes())
						{
							imgAttr.SetWrapMode(WrapMode.Tile);
							g.DrawImage(img, plmImgRect, 0, 0, cutOut, img.Height, GraphicsUnit.Pixel, imgAttr);
						}
					}

					left += cutOut;
				}
			}

			if (left >= treeOutlineRight)
			{
				return;
			}

			if (_checkBoxes && node.HasCheckBox)
			{
				InnerCheckBox cbox = visibleNode.CheckBox;
				cbox.Left = left;
				_activeStyle.DrawCheckBox(g, cbox);

				left += cbox.Rect.Width;
			}

			if (left >= treeOutlineRight)
			{
				return;
			}

			if (ShowNodeIcon && _imgListIcons.Images.Count > 0)
			{
				// The icon is chosen by state. A selected node uses its opened or plain highlight
				// icon, an unselected opened node uses OpenedIcon, and any other node uses
				// StandardIcon.
				int iconIndex = node.StandardIcon;
				if (IsNodeSelected(node, 0))
				{
					iconIndex = node.Opened ? node.OpenedHighlightIcon : node.HighlightIcon;
				}
				else
				{
					if (node.Opened)
					{
						iconIndex = node.OpenedIcon;
					}
				}

				// The advance starts as the list's ImageSize width, so text stays in line even
				// when the index is -1 or out of range and nothing is drawn.
				int imgWidth = _imgListIcons.ImageSize.Width;
				if (iconIndex != -1 && iconIndex < _imgListIcons.Images.Count)
				{
					Image img = _imgListIcons.Images[iconIndex];
					if (null != img)
					{
						int iconImgY = top + (_rowHeight - img.Height) / 2;
						imgWidth = Math.Min(Math.Max(0, treeOutlineRight - left), img.Width);
						if (imgWidth > 0)
						{
							ImageAttributes imgAttr = new ImageAttributes();
							imgAttr.SetWrapMode(WrapMode.Tile);
							g.DrawImage(img, new Rectangle(left, iconImgY, imgWidth, img.Height), 0, 0, imgWidth, img.Height, GraphicsUnit.Pixel, imgAttr);
							imgAttr.Dispose();
						}
					}
				}

				// IconX is refreshed only during a dirty repaint. SetClickArea reads it to
				// hit-test the icon.
				if (DirtyView && visibleNode != null)
				{
					visibleNode.IconX = left;
				}

				left += imgWidth;
			}

			if (left >= treeOutlineRight)
			{
				return;
			}

			if (RowLinesMode.Node == _rowLinesMode)
			{
				left += RowLinesWidth;
			}

			// The text rectangle runs from the current x to the outline's right edge, allowing for
			// horizontal scroll and the working area's left offset. When icons are enabled, one
			// pixel is kept between the icon and the text.
			Rectangle nodeRectangle = new Rectangle(left, top, treeOutlineRight - left - _horSB.Position + unindented.X, _rowHeight);
			if (ShowNodeIcon)
			{
				nodeRectangle.X += 1;
				nodeRectangle.Width -= 1;
			}

			// With only the outline shown and no full-row select, the rectangle shrinks to the
			// text width so the highlight hugs the text. Room is kept for an error icon (plus a
			// 3-pixel gap) and for a browse button.
			if (!FullRowSelect && OnlyOutlineVisible)
			{
				int calcWidth = node.GetTextWidth(g, _activeStyle, new DrawInfo(this, node));
				Common.Error err;
				if (visibleNode.Errors.TryGet(0, out err))
				{
					calcWidth += err.ImageSize.Width + 3;
				}

				if ((this is ListViewBox) && (visibleNode.HasInnerControl(((ListViewBox)this).RootColumnID, ColumnType.BrowseButton)))
				{
					calcWidth += SubButton.CalculateWidth(nodeRectangle);
				}

				if (nodeRectangle.Width > calcWidth)
				{
					nodeRectangle.Width = calcWidth;
				}
			}

			// Derived views can draw extra content and shrink or move the rectangle by ref before
			// the selection and text are drawn.
			DrawSpecial(g, visibleNode, null, ref nodeRectangle);

			DrawNodeExtra(g, node, null, nodeRectangle);
		}

		protected virtual void DrawSpecial(Graphics g, VisibleNode vn, IColumnNode column, ref Rectangle rect)
		{
		}

		internal virtual void DrawNodeExtra(Graphics g, TreeNode node, ColumnNode column, Rectangle rect)
		{
			// The text is drawn in the original rectangle even if DrawSelection changed its copy.
			// A DrawSelection override can also return false to draw the text itself.
			Rectangle rectOrig = rect;

			bool drawNodeText = true;

			if (IsNodeSelected(node, 0))
			{
				drawNodeText = DrawSelection(g, node, column, false, ref rect);
			}

			if (drawNodeText)
			{
				DrawNodeText(g, node, null, rectOrig, null);
			}
		}

		internal virtual bool DrawSelection(Graphics g, TreeNode node, ColumnNode column, bool forced, ref Rectangle rect)
		{
			_activeStyle.DrawSelection(g, new DrawInfo(this, node, column), rect);
			return true;
		}

		internal virtual void DrawNodeText(Graphics g, TreeNode node, ColumnNode column, Rectangle rect, string differentText)
		{
			_activeStyle.DrawText(g, new DrawInfo(this, node, column), rect);
		}

		private void DrawError(Graphics g)
		{
			// The error overlay shows only when the document has no nodes and reports an
			// ErrorDescription. Any other state removes it.
			bool showError = false;
			if (UsedDocument != null)
			{
				if (UsedDocument.Count == 0)
				{
					ErrorDescription errDescr = ((ListDocBase)UsedDocument).Error;
					if (errDescr != null)
					{
						// The Error object is created once and then reused. Each paint updates its
						// text and places it 3 pixels inside the working area's top-left corner.
						if (_error == null)
						{
							_error = new Torvodex.ListControls.Common.Error(this, null, null, errDescr.Text, errDescr.Icon);
						}

						Point p = WorkingRectangle.Location;
						_error.Location = new Point(p.X + 3, p.Y + 3);
						_error.Text = errDescr.Text;
						_error.OnPaint(g);
						showError = true;
					}
				}
			}

			if (!showError)
			{
				RemoveError();
			}
		}

		protected virtual void InvalidateIfRedraw()
		{
			if (Redraw)
			{
				Invalidate();
			}
		}

		protected override void OnBackColorChanged(EventArgs e)
		{
			_activeStyle.BackColor = BackColor;
			base.OnBackColorChanged(e);
		}

		protected override void OnResize(EventArgs e)
		{
			// Sub-controls are hidden on every resize call. The rows and scrollbars are rebuilt
			// only when the size really differs from the last one seen.
			base.OnResize(e);
			HideAllSubControl();
			if (!Size.Equals(_oldSize))
			{
				DirtyVisibleNodes = true;
				DirtyView = true;
				UpdateScrollBars();
				_oldSize = Size;
			}
		}

		protected virtual void HorSB_Scroll(object sender, ScrollEventArgs e)
		{
			// A horizontal scroll does not change which rows are on screen, so it only marks the
			// view for repainting.
			DirtyView = true;
			HideAllSubControl();
		}

		protected virtual void VerSB_Scroll(object sender, ScrollEventArgs e)
		{
			// A scroll event that leaves the position unchanged is ignored. Otherwise the rows are
			// rebuilt, because the first row is derived from the vertical position.
			int diff = e.NewValue - e.OldValue;
			if (diff == 0)
			{
				return;
			}

			HideAllSubControl();
			DirtyVisibleNodes = true;
		}

		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown(e);

			if (IsResizingColumn)
			{
				return;
			}

			// The view takes focus and records the click point and button before any hit test.
			// SelectNode later compares this button with the live state to tell a mouse-up call
			// from a mouse-down call.
			Focus();

			_lastClickLocation = new Point(e.X, e.Y);
			_lastMouseDown = e.Button;

			// Clicks to the right of the outline are ignored unless full-row select is on.
			if (_lastClickLocation.X > OutlineWidth && !FullRowSelect)
			{
				return;
			}

			VisibleNode vn = GetVisibleNode(_lastClickLocation);
			if (vn == null)
			{
				if (_visibleNodes.Count == 0)
				{
					return;
				}

				// On empty space below the rows, a right-click falls back to the first row so it
				// still has a target node. Any other button does nothing.
				if (_lastMouseDown != MouseButtons.Right)
				{
					return;
				}

				vn = _visibleNodes[0];
			}

			ITreeNode node = vn.Node;
			if (!IsNodeEnabled(node, 0))
			{
				return;
			}

			// Disabled nodes ignore clicks. Unselectable nodes accept only clicks on the expand
			// glyph.
			if (!IsNodeSelectable(node) && (vn.ClickArea != ClickArea.Expand))
			{
				return;
			}

			switch (vn.ClickArea)
			{
				case ClickArea.Icon:
				case ClickArea.NodeText:
					if (_document != null)
					{
						if (e.Button == MouseButtons.Left || e.Button == MouseButtons.Right)
						{
							SelectNode(node, vn.ColumnID, false);
						}
					}

					break;

				case ClickArea.CheckBox:
					if (e.Button == MouseButtons.Left)
					{
						// The checkbox is drawn pushed until OnMouseUp releases it. Clicking a
						// selected node's box toggles every selected box.
						vn.CheckBox.IsPushed = true;
						UpdateCheckBoxStateInSelection(node);
					}

					break;

				case ClickArea.Expand:
					if (e.Button == MouseButtons.Left)
					{
						ToggleExpandNode(node, false);
					}

					break;
			}

			vn.ClickArea = ClickArea.None;
		}

		protected override void OnMouseMove(MouseEventArgs e)
		{
			base.OnMouseMove(e);
			if (_document == null)
			{
				return;
			}

			if (IsResizingColumn)
			{
				return;
			}

			Point curpos = new Point(e.X, e.Y);
			if (!_dragDisable && ((e.Button & MouseButtons.Left) == MouseButtons.Left))
			{
				// A drag starts once the left button has moved more than 3 pixels on either axis
				// from the mouse-down point. The selection is gathered in visible order, and
				// NodeDragging handlers may change it. DragNodes runs only if nodes remain.
				if ((Math.Abs(_lastClickLocation.X - curpos.X) > 3) || (Math.Abs(_lastClickLocation.Y - curpos.Y) > 3))
				{
					ITreeNodeCollection selection = _document.GetSelection(new VisibleOrderComparer());
					ListControlDragEventArgs dragArgs = new ListControlDragEventArgs(selection, null);
					OnNodeDragging(dragArgs);
					if (dragArgs.DragDropNodes.Count > 0)
					{
						_document.DragNodes(dragArgs.DragDropData);
						_dragStart = true;
					}
				}
			}

			VisibleNode vn = GetVisibleNode(curpos);
			if (vn != null)
			{
				vn.OnMouseMove(curpos);
			}

			if (_allowTooltips)
			{
				// Tooltips are considered only when no button is held and the pointer is over node
				// text right of TextX. If ShowToolTip has nothing to show, an active tooltip is
				// turned off.
				if (e.Button == MouseButtons.None)
				{
					if (vn != null)
					{
						if ((vn.ClickArea == ClickArea.NodeText) && curpos.X > vn.TextX)
						{
							if (ShowToolTip(vn))
							{
								return;
							}
						}
					}

					if (_toolTipNode.Active)
					{
						_toolTipNode.Active = false;
					}
				}
			}

			if (_error != null)
			{
				_error.OnMouseMove(curpos);
			}
		}

		protected override void OnMouseUp(MouseEventArgs e)
		{
			base.OnMouseUp(e);
			if (_document == null)
			{
				return;
			}

			// The hit test uses the mouse-down point, not the release point, so releasing over
			// another row still acts on the pressed one.
			VisibleNode vn = GetVisibleNode(_lastClickLocation);
			if (vn != null)
			{
				vn.CheckBox.IsPushed = false;
			}

			Cursor = Cursors.Default;

			// A finished drag raises NodeDragged with the current selection and skips the click
			// selection below.
			if (_dragStart)
			{
				OnNodeDragged(new ListControlDragEventArgs(_document.GetSelection(), null));
				_dragStart = false;
				return;
			}

			if (vn != null)
			{
				switch (vn.ClickArea)
				{
					case ClickArea.Icon:
					case ClickArea.NodeText:
						if (e.Button.IsAnyOf(new Enum[] { MouseButtons.Left, MouseButtons.Right }))
						{
							SelectNode(vn.Node, vn.ColumnID, false);
						}

						break;
				}
			}
		}

		protected override void OnMouseLeave(EventArgs e)
		{
			base.OnMouseLeave(e);
			_toolTipNode.Hide(this);
		}

		protected override void OnMouseWheel(MouseEventArgs e)
		{
			base.OnMouseWheel(e);
			if (_document == null)
			{
				return;
			}

			bool allowScroll;
			if (LastVisibleNode != null)
			{
				// Scrolling down is refused when one more item would still fit below the last row,
				// meaning the bottom is already reached. For example, with working height 170,
				// ItemHeight 17 and the last row's top at 153, 170 >= 170 blocks it. In every
				// other case IsNeedToScroll decides.
				bool lessThanOnelLInePlusHeight = WorkingRectangle.Height >= (LastVisibleNode.Rect.Top + ItemHeight);
				bool notEnoughItemsToScroll = lessThanOnelLInePlusHeight;
				if ((e.Delta < 0) && (notEnoughItemsToScroll != false))
				{
					allowScroll = false;
				}
				else
				{
					allowScroll = IsNeedToScroll;
				}
			}
			else
			{
				allowScroll = IsNeedToScroll;
			}

			if (allowScroll)
			{
				if (e.Delta >= 120 || e.Delta <= 120)
				{
					// The scroll moves by one wheel step in the direction given by the sign of the
					// delta.
					_verSB.ScrollBy((e.Delta < 0) ? ScrollDirection.Down : ScrollDirection.Up, ScrollChange.Wheel);
					DirtyView = true;
				}
			}
		}

		protected override void OnClick(EventArgs e)
		{
			base.OnClick(e);
			// Views other than ListViewTree raise NodeClicked for a selectable node under the last
			// mouse-down point.
			if (!(this is ListViewTree))
			{
				VisibleNode vn = GetVisibleNode(_lastClickLocation);
				if ((vn != null) && (((Node)vn.Node).IsSelectable))
				{
					OnNodeClicked(new ListControlEventArgs(vn.Node, vn.ClickArea));
				}
			}
		}

		protected override void OnDoubleClick(EventArgs e)
		{
			base.OnDoubleClick(e);
			// Only a double-click with the left button counts. A ListControlMouseEventArgs can
			// supply an already hit-tested row; otherwise the row under the last click point is
			// used. Only column 0 reacts.
			if (LastMouseDown != MouseButtons.Left)
			{
				return;
			}

			Focus();

			ListControlMouseEventArgs mevt = e as ListControlMouseEventArgs;
			VisibleNode vn;
			if (mevt != null)
			{
				vn = mevt.NodeUnderMouse;
			}
			else
			{
				vn = GetVisibleNode(_lastClickLocation);
			}

			if ((vn == null) || (vn.ColumnID != 0))
			{
				return;
			}

			if (!(this is ListViewTree))
			{
				TreeNode double_clicked = vn.Node as TreeNode;
				OnNodeDoubleClicked(new ListControlEventArgs(double_clicked, vn.ClickArea));
			}

			// After raising the event, a double-click on an enabled parent toggles it open or
			// closed.
			TreeNode node = vn.Node as TreeNode;
			if (!node.IsParent || node.Disabled)
			{
				return;
			}

			ToggleExpandNode(node, false);
		}

		protected override bool IsInputKey(Keys keyData)
		{
			// Return, Escape and Tab without Alt, while a node is active, first go to
			// NodeSpecialKeyDown handlers. If the handlers keep DefaultAction true, the key is not
			// claimed as input and the form's own key handling applies. If they clear it, the key
			// reaches OnKeyDown.
			if ((keyData & Keys.Alt) == 0)
			{
				Keys k = keyData & Keys.KeyCode;
				if (k == Keys.Return || k == Keys.Escape || k == Keys.Tab)
				{
					if (ActiveNode != null)
					{
						return !OnNodeSpecialKeyDown(new ListControlSpecialKeyDownEventArgs(ActiveNode as ITreeNodeExt2, ActiveColumnID, k));
					}
				}
			}

			return base.IsInputKey(keyData);
		}

		/// <summary>
		/// Raises the plain KeyDown event without the navigation in OnKeyDown, so derived views can
		/// call it directly.
		/// </summary>
		protected void OnKeyDownBase(KeyEventArgs e)
		{
			base.OnKeyDown(e);
		}

		protected override void OnKeyDown(KeyEventArgs e)
		{
			if (_document == null)
			{
				return;
			}

			// KeyDown handlers run before any navigation, and setting Handled stops it. With no
			// document, neither the event nor navigation happens.
			OnKeyDownBase(e);
			if (e.Handled)
			{
				return;
			}

			ITreeNode activeNode = ActiveNode;
			switch (e.KeyCode)
			{
				case Keys.Down:
					VisibleNode vn = GetVisibleNode(activeNode);
					// The view scrolls along when the active row is last on screen, or when the
					// row after it would cross the bottom. With bottom 200, ItemHeight 17 and row
					// top 170, 204 > 200 counts as last.
					bool isLastVisible = (IsLastVisibleNode(activeNode)) || (vn != null && ((vn.Rect.Top + 2 * ItemHeight) > WorkingRectangle.Bottom));
					MoveSelectionByLine(activeNode, isLastVisible, ScrollDirection.Down);
					return;

				case Keys.Up:
					MoveSelectionByLine(activeNode, IsFirstVisibleNode(activeNode), ScrollDirection.Up);
					return;

				case Keys.Left:
				case Keys.Back:
					if (activeNode == null)
					{
						return;
					}

					// Left or Backspace closes an open node. Otherwise it moves to the parent, but
					// not to the hidden root at level -1, and scrolls there if the parent is off
					// screen.
					if (activeNode.Opened)
					{
						CollapseNode(activeNode);
					}
					else if ((activeNode.Parent != null) && (activeNode.Parent.Level > -1))
					{
						SelectNode(activeNode.Parent as ITreeNode, ActiveColumnID, (Keys.Shift == ModifierKeys) || (Keys.Control == ModifierKeys));
						vn = GetVisibleNode(activeNode.Parent as ITreeNode);
						if (vn == null)
						{
							ScrollToNode(activeNode.Parent as TreeNode, -1, false, false);
						}

						DirtyView = true;
					}

					return;

				case Keys.Right:
					if (activeNode == null)
					{
						return;
					}

					if (activeNode.Opened)
					{
						// Right on an open node acts as Down, by calling this method again with a
						// fresh event. The modifier keys are still read live from ModifierKeys.
						OnKeyDown(new KeyEventArgs(Keys.Down));
					}
					else
					{
						ExpandNode(activeNode, false);
					}

					return;

				case Keys.Space:
					// Space first toggles checkboxes in the selection. Only when no box changed
					// does it select the active node with forceActive.
					bool isCheckboxChanged = UpdateCheckBoxStateInSelection(null);
					if (isCheckboxChanged)
					{
						return;
					}

					if (activeNode == null)
					{
						return;
					}

					SelectNode(activeNode, ActiveColumnID, true);
					return;

				case Keys.PageDown:
					MoveSelectionByPage(activeNode, ScrollDirection.Down);
					return;

				case Keys.PageUp:
					MoveSelectionByPage(activeNode, ScrollDirection.Up);
					return;

				case Keys.Home:
					ITreeNode firstVisibleNode = _document.GetFirstVisibleNode(_inverseOrder);
					if (firstVisibleNode == null)
					{
						return;
					}

					SelectNode(firstVisibleNode, ActiveColumnID, Keys.Shift == ModifierKeys);
					if (!IsFirstVisibleNode(firstVisibleNode))
					{
						// Home and End select the first or last visible node and jump the
						// scrollbar to 0 or Maximum when that node is not already the edge row.
						_verSB.Position = 0;
					}

					DirtyVisibleNodes = true;
					DirtyView = true;
					return;

				case Keys.End:
					ITreeNode lastVisibleNode = _document.GetLastVisibleNode(_inverseOrder);
					if (lastVisibleNode == null)
					{
						return;
					}

					SelectNode(lastVisibleNode, ActiveColumnID, Keys.Shift == ModifierKeys);
					if (!IsLastVisibleNode(lastVisibleNode))
					{
						_verSB.Position = _verSB.Maximum;
					}

					DirtyVisibleNodes = true;
					DirtyView = true;
					return;

				case Keys.Add:
				case Keys.Oemplus:
					if (activeNode == null)
					{
						return;
					}

					// Plus and minus set Opened on the node directly rather than through
					// ExpandNode or CollapseNode.
					activeNode.Opened = true;
					DirtyView = true;
					return;

				case Keys.Subtract:
				case Keys.OemMinus:
					if (activeNode == null)
					{
						return;
					}

					activeNode.Opened = false;
					DirtyView = true;
					return;

				case Keys.Multiply:
					if (e.Control)
					{
						// With Ctrl, * expands the whole document recursively from its root.
						// Without it, * expands the active node's subtree.
						ExpandNode(UsedDocument.RootNode, true);
					}
					else if (activeNode != null)
					{
						ExpandNode(activeNode, true);
					}

					DirtyView = true;
					return;

				case Keys.Divide:
					CollapseNode(e.Control ? UsedDocument.RootNode : activeNode);
					return;

				case Keys.A:
					if (e.Control)
					{
						// Ctrl+A works only in the two multi-select modes with column 0 visible.
						// Each SelectNode call moves the active marker, so the node that was
						// active before is reactivated at the end.
						if (SelectionMode.HasAnyFlag(new Enum[] { SelectionMode.MultiSimple, SelectionMode.MultiExtended }) && IsColumnVisible(0))
						{
							ITreeNode prevActiveNode = ActiveNode;
							SelectChildNodes(_document.RootNode, 0, true);

							// re-activate the node
							ActivateNode(prevActiveNode, 0);
						}
					}

					return;
			}
		}

		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			// Typed characters go to QuickSearch first, which is created on first use. Base
			// KeyPress runs only for characters it does not consume.
			if (!QuickSearch.Handle(e))
			{
				base.OnKeyPress(e);
			}
		}

		protected override void OnEnter(EventArgs e)
		{
			base.OnEnter(e);
			// Focus changes affect how rows are drawn (DrawInfo.IsViewFocused), so the view
			// repaints on entry and exit.
			DirtyView = true;
		}

		protected override void OnLeave(EventArgs e)
		{
			base.OnLeave(e);
			DirtyView = true;
		}

		protected override void OnGotFocus(EventArgs e)
		{
			// On focus with no active node, the first selected node is reselected with forceActive
			// so keyboard navigation has a starting point.
			if (ActiveNode == null)
			{
				if (_document != null)
				{
					var selectedNodes = UsedDocument.GetSelection();
					if (selectedNodes.Count > 0)
					{
						SelectNode(selectedNodes[0], 0, true);
					}
					else if (_visibleNodes.Count > 0)
					{
						IsColumnVisible(0);
					}
				}
			}

			base.OnGotFocus(e);
			DirtyView = true;
		}

		protected override void OnLostFocus(EventArgs e)
		{
			base.OnLostFocus(e);
		}

		protected override void OnVisibleChanged(EventArgs e)
		{
			base.OnVisibleChanged(e);

			if (!Visible)
			{
				return;
			}

			// UpdateScrollBars returns early while hidden, so the scrollbars are brought up to
			// date here. Any scroll request cached while hidden is then replayed and cleared.
			UpdateScrollBars();

			if (_cachedScrollNode != null)
			{
				ScrollToNode(_cachedScrollNode, -1, true, true);
			}

			_cachedScrollNode = null;
		}

		protected bool OnNodeSpecialKeyDown(ListControlSpecialKeyDownEventArgs e)
		{
			if (NodeSpecialKeyDown != null)
			{
				NodeSpecialKeyDown(this, e);
			}

			// The result is DefaultAction as the handlers left it; with no handlers it is the
			// value the event args started with.
			return e.DefaultAction;
		}

		#region virtual public events

		public event EventHandler<ListControlCancelEventArgs> SelectionChanging;

		public event EventHandler<ListControlEventArgs> SelectionChanged;

		public event EventHandler<ListControlToolTipEventArgs> NeedToolTip;

		public event EventHandler<ListControlCancelEventArgs> BranchOpening;
		public event EventHandler<ListControlEventArgs> BranchOpened;

		public event EventHandler<ListControlCancelEventArgs> BranchClosing;
		public event EventHandler<ListControlEventArgs> BranchClosed;

		public event EventHandler<ListControlEventArgs> NodeCheckStateChanged;

		public event EventHandler<ListControlDragEventArgs> NodeDragging;
		public event EventHandler<ListControlDragEventArgs> NodeDragged;

		public event EventHandler<ListControlEventArgs> NodeClicked;
		public event EventHandler<ListControlEventArgs> NodeDoubleClicked;
		public event EventHandler<ListControlSpecialKeyDownEventArgs> NodeSpecialKeyDown;

		protected virtual void OnSelectionChanging(ListControlCancelEventArgs e)
		{
			if (SelectionChanging != null)
			{
				SelectionChanging(this, e);
			}
		}

		protected virtual void OnSelectionChanged(ListControlEventArgs e)
		{
			if (SelectionChanged != null)
			{
				SelectionChanged(this, e);
			}
		}

		/// <summary>
		/// Always throws NotSupportedException, pointing callers to the selection events instead.
		/// </summary>
		protected virtual void OnNodeDeselected(ListControlEventArgs e)
		{
			throw new NotSupportedException("Use NodeSelecting/NodeSelected instead");
		}

		protected virtual void OnNeedToolTip(ListControlToolTipEventArgs e)
		{
			if (NeedToolTip != null)
			{
				NeedToolTip(this, e);
			}
		}

		/// <summary>
		/// The branch events are raised through protected internal methods, so other types in the
		/// assembly can raise them for this view.
		/// </summary>
		protected internal virtual void OnBranchOpening(ListControlCancelEventArgs e)
		{
			if (BranchOpening != null)
			{
				BranchOpening(this, e);
			}
		}

		protected internal virtual void OnBranchOpened(ListControlEventArgs e)
		{
			if (BranchOpened != null)
			{
				BranchOpened(this, e);
			}
		}

		protected internal virtual void OnBranchClosing(ListControlCancelEventArgs e)
		{
			if (BranchClosing != null)
			{
				BranchClosing(this, e);
			}
		}

		protected internal virtual void OnBranchClosed(ListControlEventArgs e)
		{
			if (BranchClosed != null)
			{
				BranchClosed(this, e);
			}
		}

		protected virtual void OnNodeCheckStateChanged(ListControlEventArgs e)
		{
			if (NodeCheckStateChanged != null)
			{
				NodeCheckStateChanged(this, e);
			}
		}

		protected virtual void OnNodeDragging(ListControlDragEventArgs e)
		{
			if (NodeDragging != null)
			{
				NodeDragging(this, e);
			}
		}

		protected virtual void OnNodeDragged(ListControlDragEventArgs e)
		{
			if (NodeDragged != null)
			{
				NodeDragged(this, e);
			}
		}

		protected void OnNodeClicked(ListControlEventArgs e)
		{
			if (NodeClicked != null)
			{
				NodeClicked(this, e);
			}
		}

		protected void OnNodeDoubleClicked(ListControlEventArgs e)
		{
			if (NodeDoubleClicked != null)
			{
				NodeDoubleClicked(this, e);
			}
		}

		#endregion virtual public events

		/// <summary>
		/// Virtual so derived views can hit-test their own columns. The base version also sets the
		/// row's click area and resets its column to 0.
		/// </summary>
		protected virtual VisibleNode GetVisibleNode(Point pt)
		{
			return _visibleNodes.Get(pt);
		}

		protected VisibleNode GetVisibleNode(ITreeNode node)
		{
			return _visibleNodes.Get(node);
		}

		protected VisibleNode LastVisibleNode
		{
			get
			{
				return _visibleNodes.Last;
			}
		}

		protected bool IsLastVisibleNode(ITreeNode node)
		{
			return _visibleNodes.IsLast(node);
		}

		protected bool IsFirstVisibleNode(ITreeNode node)
		{
			return _visibleNodes.IsFirst(node);
		}

		/// <summary>
		/// A row counts as visible only if it fits fully above the working area's bottom edge. A
		/// partly clipped last row does not count.
		/// </summary>
		protected bool IsNodeVisible(ITreeNode node)
		{
			VisibleNode vn = GetVisibleNode(node);
			if (vn != null)
			{
				return vn.Rect.Top + _rowHeight <= WorkingRectangle.Bottom;
			}

			return false;
		}

		protected virtual Size OccupiedSize
		{
			get
			{
				if (_document == null)
				{
					return Size.Empty;
				}

				// Width is the widest measured row and height is one ItemHeight per visible
				// document node. ShowHScrollbar compares this size with the working area.
				return new Size(MaxWidthOfOutline, ItemHeight * _document.VisibleCount);
			}
		}

		protected virtual int OutlineWidth
		{
			get
			{
				return Size.Width;
			}
		}


		// Overridden in ListViewBox by max length of columns
		protected virtual int WidthOfAllColumns
		{
			get
			{
				return MaxWidthOfOutline;
			}
		}

		internal virtual int MaxWidthOfOutline
		{
			get
			{
				// Only rows now on screen are measured, and deleted nodes are skipped. Each width
				// is the text width plus the absolute TextX, which already includes indent, glyph,
				// checkbox and icon, plus 3 pixels. For example, text 80 at TextX 40 gives 123.
				// The Graphics object is created for this measurement and disposed here.
				int result = 0;
				using (Graphics g = GetLVGraphics(null))
				{
					foreach (VisibleNode vn in _visibleNodes)
					{
						if (((TreeNode)vn.Node).IsDeleted())
						{
							continue;
						}

						DrawInfo dInfo = new DrawInfo(this, vn.Node);
						int textWidth = ((TreeNode)vn.Node).GetTextWidth(g, _activeStyle, dInfo) + Math.Abs(vn.TextX);
						result = Math.Max(textWidth, result);
					}
				}

				return result + 3;
			}
		}

		internal virtual Rectangle WorkingRectangle
		{
			get
			{
				// The client area minus the border on every side, the caption at the top and any
				// visible scrollbar at the right or bottom. For a 200x150 client with border 1,
				// caption 20 and only a vertical 18-pixel scrollbar, the result is (1, 21, 180,
				// 128). Negative sizes are clamped to 0.
				int cap = _caption.EffectiveHeight;
				int bor = _activeBorder.Width;
				Rectangle rect = new Rectangle(ClientRectangle.Left + bor, ClientRectangle.Top + bor + cap, ClientRectangle.Width, ClientRectangle.Height - cap);
				int horDoubleBor = 2 * bor;
				rect.Width -= horDoubleBor;
				rect.Height -= horDoubleBor;
				rect.Width -= WidthOfVerticalSB;
				rect.Height -= HeightOfHorizontalSB;
				if (rect.Height < 0)
				{
					rect.Height = 0;
				}

				if (rect.Width < 0)
				{
					rect.Width = 0;
				}

				return rect;
			}
		}

		private bool UpdateCheckBoxStateInSelection(ITreeNode hitNode)
		{
			if (!CheckBoxes)
			{
				return false;
			}

			ITreeNodeCollection nodes = _document.GetSelection();
			ITreeNode activeNode = nodes.ActiveNode;
			// With no hit node (the Space key), the active node is used. The new state is the
			// opposite of the hit node's: Unchecked becomes Checked, and Checked or SemiChecked
			// becomes Unchecked.
			if (hitNode == null)
			{
				hitNode = activeNode;
			}

			bool checkboxChanged = false;
			if (hitNode != null)
			{
				CheckboxState newState = hitNode.CheckState == CheckboxState.Unchecked ? CheckboxState.Checked : CheckboxState.Unchecked;
				// A hit on a selected node applies the new state to every selected node that
				// differs. A hit outside the selection changes only that node. The result is true
				// when any box really changed, which lets Space skip its selection step.
				if (nodes.Contains(hitNode) == true)
				{
					foreach (ITreeNode node in nodes)
					{
						CheckboxState st = node.CheckState;
						if (st != newState)
						{
							checkboxChanged |= SetCheckBoxState(node, newState);
						}
					}
				}
				else
				{
					checkboxChanged |= SetCheckBoxState(hitNode, newState);
				}
			}

			return checkboxChanged;
		}

		private bool SetCheckBoxState(ITreeNode node, CheckboxState newState)
		{
			if (node == null)
			{
				return false;
			}

			bool result = false;
			// Nodes without a checkbox, or with a disabled one, are skipped. Each changed node
			// raises NodeCheckStateChanged on its own.
			if (node.HasCheckBox && !node.CheckBoxDisabled)
			{
				node.CheckState = newState;
				VisibleNode vn = GetVisibleNode(node);
				OnNodeCheckStateChanged(new ListControlEventArgs(node, vn != null ? vn.ClickArea : ClickArea.None));
				DirtyView = true;
				result = true;
			}

			return result;
		}

		protected virtual bool IsOutlineVisible
		{
			get { return true; }
		}

		protected virtual bool OnlyOutlineVisible
		{
			get { return true; }
		}

		protected int ItemHeight
		{
			// Row pitch is the row height plus the row-line gap, for example 17 + 1 = 18. The gap
			// is 0 while row lines are off.
			get { return _rowHeight + RowLinesWidth; }
		}

		protected virtual int GetVisibleRowCount(bool entireRow)
		{
			int result;
			// With entireRow set, only complete rows are counted; otherwise a partial last row
			// adds one. A 128-pixel area with ItemHeight 18 gives 7 whole rows (126 px) or 8 with
			// the partial one.
			result = WorkingRectangle.Height / ItemHeight;
			if (!entireRow)
			{
				if (result * ItemHeight != WorkingRectangle.Height)
				{
					result += 1;
				}
			}

			return result;
		}

		protected virtual bool IsNodeSelected(ITreeNode node, int columnID)
		{
			return node != null && node.Selected;
		}

		protected virtual bool IsNodeEnabled(ITreeNode node, int columnID)
		{
			return node != null && ((TreeNode)node).IsEnabled(columnID);
		}

		private static bool IsNodeSelectable(ITreeNode node)
		{
			return node != null && (((Node)node).IsSelectable);
		}

		protected virtual bool IsColumnActive(int columnID)
		{
			return true;
		}

		protected virtual bool IsColumnVisible(int columnID)
		{
			return true;
		}

		protected virtual void SelectChildNodes(ITreeNode parent, int columnID, bool select)
		{
			// Each node returned by GetChilds(true) that is not already selected goes through
			// SelectNode with forceActive false. The current modifier keys therefore decide how
			// each one is added.
			foreach (ITreeNode node in ((INode)parent).GetChilds(true))
			{
				if (!IsNodeSelected(node, columnID))
				{
					SelectNode(node, columnID, false);
				}
			}
		}

		protected virtual bool SelectNode(ITreeNode node, int columnID, bool forceActive)
		{
			// Null, disabled and unselectable nodes are refused with false before the selection is
			// touched.
			if (node == null)
			{
				return false;
			}

			if (!IsNodeEnabled(node, columnID))
			{
				return false;
			}

			if (!IsNodeSelectable(node))
			{
				return false;
			}

			bool isSelected = IsNodeSelected(node, columnID);

			var selection = _document.GetSelection();
			TreeNode prevActiveNode = selection.ActiveNode as TreeNode;
			TreeNode tNode = (TreeNode)node;

			// leftButtonPressed reads the live mouse state. leftButtonPressedPreviously is true
			// when the last mouse-down was left but the button is now up, which marks a call from
			// OnMouseUp.
			bool leftButtonPressed = MouseButtons == MouseButtons.Left;
			bool leftButtonPressedPreviously = LastMouseDown == MouseButtons.Left && !leftButtonPressed;

			bool ignoreModifierKeyState = _addSelection;
			bool operationResult = true;
			switch (SelectionMode)
			{
				case SelectionMode.None:
					break;
				case SelectionMode.One:
					if (!isSelected)
					{
						if (selection.Count > 0)
						{
							// In single mode, CanSelectNode is asked before the current selection
							// is dropped, so a refusal leaves the old node selected. The first
							// argument tells the node whether the selection is now empty.
							if (!tNode.CanSelectNode(this, columnID))
							{
								return false;
							}

							((TreeNode)selection[0]).DeselectNode(true, -1);
						}

						operationResult = tNode.SelectNode(selection.Count == 0, true, true, columnID, this);
					}

					break;
				case SelectionMode.MultiSimple:
				case SelectionMode.MultiExtended:
					// Shift or forceActive selects a range by visible index between the previous
					// active node and the target. The walk starts at the upper node and follows
					// GetNextNode: with the active node at index 3 and the target at 6, four nodes
					// are collected starting from index 3.
					if (ModifierKeys.HasFlag(Keys.Shift) || forceActive)
					{
						bool makeActive = ModifierKeys.HasFlag(Keys.Control) || forceActive;
						if (prevActiveNode != null)
						{
							Node fNode = (Node)(_inverseOrder ? _document.GetFirstVisibleNode(true) : _document.RootNode);
							int thisNodeIdx = tNode.GetVisibleIndex(fNode, _inverseOrder);
							int prevNodeIdx = prevActiveNode.GetVisibleIndex(fNode, _inverseOrder);
							int colLowId = ActiveColumnID;
							TreeNodeCollection changedSelection = new TreeNodeCollection(_document, CollectionType.FoundNodes);
							INode tmpNode = thisNodeIdx > prevNodeIdx ? prevActiveNode : node;
							for (int visInx = Math.Min(thisNodeIdx, prevNodeIdx); visInx <= Math.Max(thisNodeIdx, prevNodeIdx); visInx++)
							{
								changedSelection.AddNode(tmpNode);
								tmpNode = tmpNode.GetNextNode(true, true);
							}

							// When forceActive hits an already selected node, the previous active
							// node is deselected and taken out of the range.
							if (forceActive)
							{
								if (isSelected)
								{
									prevActiveNode.DeselectNode(false, new[] { colLowId }, this);
									((NodeCollection)changedSelection).RemoveNode(prevActiveNode);
								}
							}

							// Ctrl or forceActive moves the active marker to the target. Otherwise
							// the anchor stays, and at the end every selected node outside the
							// range is deselected, so a plain Shift-click replaces the selection
							// with the range.
							if (makeActive)
							{
								ActivateNode(node, columnID);
							}

							int[] tmpRange = GetVisibleColumnsRange(colLowId, columnID);
							foreach (TreeNode tNodeInSel in changedSelection)
							{
								if (!tNodeInSel.IsSelected(tmpRange, true, !makeActive))
								{
									operationResult &= tNodeInSel.SelectNode(true, !makeActive, false, tmpRange, this);
								}
							}

							if (!makeActive)
							{
								foreach (TreeNode tNodeInSel in selection)
								{
									if (changedSelection.GetNode(tNodeInSel.ID) == null)
									{
										tNodeInSel.DeselectNode(true, new[] { -1 }, this);
									}
								}
							}
						}
						else
						{
							operationResult = tNode.SelectNode(true, true, true, columnID, this);
						}
					}
					else
					{
						// Ctrl without Shift, or a call from SelectParentOnCollapseImpl, toggles
						// the target. With Ctrl this happens only on the mouse-up call, so the
						// press and release of one click do not toggle twice. A deselected node
						// still becomes active.
						if ((ModifierKeys == Keys.Control) || ignoreModifierKeyState)
						{
							if (leftButtonPressedPreviously || ignoreModifierKeyState)
							{
								if (isSelected)
								{
									operationResult = tNode.DeselectNode(false, new[] { columnID }, this);
									ActivateNode(node, columnID);
								}
								else
								{
									operationResult = tNode.SelectNode(true, false, true, columnID, this);
								}
							}
						}
						else if (leftButtonPressed)
						{
							foreach (TreeNode tNodeInSel in selection)
							{
								if (tNodeInSel != node)
								{
									tNodeInSel.DeselectNode(true, -1);
								}
							}

							operationResult = tNode.SelectNode(true, true, true, columnID, this);
						}
						else if (isSelected)
						{
							if (!node.Active || !IsColumnActive(columnID))
							{
								ActivateNode(node, columnID);
							}
						}
						else
						{
							foreach (TreeNode tNodeInSel in selection)
							{
								if (tNodeInSel != node)
								{
									tNodeInSel.DeselectNode(true, -1);
								}
							}

							operationResult = tNode.SelectNode(true, true, true, columnID, this);
						}
					}

					break;
			}

			return operationResult;
		}

		protected virtual int[] GetVisibleColumnsRange(int lowerBoundColumnId, int upperBoundColumnId)
		{
			// The base view has one column, so the range is the single-element array holding
			// column 0.
			return new int[1];
		}

		protected ITreeNode ActiveNode
		{
			get
			{
				ITreeNode result = null;
				if (_document != null)
				{
					// The active node is not cached. The document is searched for a node with its
					// Active flag set on every read, so changes made by node code show up at once.
					result = _document.GetNode(node => node.Active);
				}

				return result;
			}
		}

		internal virtual void ActivateColumn(int columnID)
		{
		}


		internal virtual bool IsColumnEnabled(int columnID)
		{
			return true;
		}

		internal void ActivateNode(ITreeNode node, int columnID)
		{
			// Keeps at most one active node: the old one is cleared before the new one is set, and
			// null just clears. The column hook runs either way.
			ITreeNode an = ActiveNode;
			if (an != null)
			{
				an.Active = false;
			}

			if (node != null)
			{
				node.Active = true;
			}

			ActivateColumn(columnID);
		}

		protected virtual int ActiveColumnID
		{
			get { return 0; }
		}

		internal virtual void HideAllSubControl()
		{
		}

		internal void ScrollToNode(TreeNode node, int visibleIndex, bool recalcColumns, bool ignoreVisibility)
		{
			// While hidden, the request is stored and OnVisibleChanged replays it later.
			if (!Visible)
			{
				_cachedScrollNode = node;
				return;
			}

			if (node == null || _document.Count < 1)
			{
				return;
			}

			// Unless ignoreVisibility is set, nothing happens when the node's row already ends
			// above the working area's bottom edge.
			if (!ignoreVisibility)
			{
				VisibleNode vn = GetVisibleNode(node);
				if (vn != null)
				{
					Rectangle nodeRect = vn.Rect;
					if (nodeRect.Bottom <= WorkingRectangle.Bottom)
					{
						return;
					}
				}
			}

			// When the document has fewer nodes than whole rows fit, everything is already on
			// screen and no scroll is needed.
			int visCount = GetVisibleRowCount(true);
			if (_document.Count < visCount)
			{
				return;
			}

			if (recalcColumns)
			{
				UpdateColumns();
			}

			if (visibleIndex == -1)
			{
				visibleIndex = node.GetVisibleIndex((Node)(_inverseOrder ? _document.GetFirstVisibleNode(true) : _document.RootNode), _inverseOrder);
			}

			int visibleIndexOffsetFromRoot;
			if (_visibleNodes.FirstNode != null)
			{
				visibleIndexOffsetFromRoot = ((Node)_visibleNodes.FirstNode).GetVisibleIndex((Node)(_inverseOrder ? _document.GetFirstVisibleNode(true) : _document.RootNode), _inverseOrder);
				if (visibleIndexOffsetFromRoot < 0)
				{
					visibleIndexOffsetFromRoot = 0;
				}
			}
			else
			{
				visibleIndexOffsetFromRoot = 0;
			}

			// Both indexes are counted from the root, or from the first visible node in inverse
			// order. The difference moves the node to the top row: with the top row at index 10,
			// the node at 25 and ItemHeight 18, the view scrolls by 270 pixels.
			_verSB.ScrollBy((visibleIndex - visibleIndexOffsetFromRoot) * ItemHeight);
		}

		protected virtual SolidBrush GetNodeTextBrush(ITreeNode node, IColumnNode column)
		{
			// Nodes of type ITreeNodeExt2 get a new brush in their own ItemColor on every call.
			// Other nodes use the style's shared item brush.
			if (node is ITreeNodeExt2)
			{
				return new SolidBrush((node as ITreeNodeExt2).ItemColor);
			}

			return _activeStyle.ItemBrush;
		}

		protected virtual Font GetNodeFont(ITreeNode node, IColumnNode column)
		{
			return _activeStyle.Font;
		}

		internal virtual string GetNodeText(ITreeNode node)
		{
			return node.Text;
		}

		internal bool OnSelectionChanging(ITreeNode node, int columnID)
		{
			ListControlSelectionChangingEventArgs e = new ListControlSelectionChangingEventArgs(node, columnID);
			e.CancelAction = false;
			OnSelectionChanging(e);
			// Returns true when no SelectionChanging handler set CancelAction.
			return !e.CancelAction;
		}

		internal virtual void OnSelectionChanged(ITreeNode node)
		{
			VisibleNode vn = GetVisibleNode(node);
			OnSelectionChanged(new ListControlEventArgs(node, vn != null ? vn.ClickArea : ClickArea.None));
		}

		internal int GetOptimalWidth()
		{
			int rowLength = 0;

			// Unlike MaxWidthOfOutline, this measures every node that GetChilds(true) returns from
			// the root, not just rows on screen. Each node contributes level * indent + text, plus
			// the glyph for parents (outside simple mode), plus the icon width when any of its
			// four icon indexes is set.
			INodeCollection childs = _document != null ? ((INode)_document.RootNode).GetChilds(true) : new NodeCollection(CollectionType.ChildNodes);
			int plusMinusWidth = _visibleNodes.PlusMinusImageSize.Width;
			int iconImageWidth = _imgListIcons.ImageSize.Width;
			using (Graphics g = GetLVGraphics(null))
			{
				foreach (ITreeNode node in childs)
				{
					int rowCalc = (node.Level * _indent) + ((TreeNode)node).GetTextWidth(g, _activeStyle, new DrawInfo(this, node));
					if (node.IsParent && !_simpleModeEnabled)
					{
						rowCalc += plusMinusWidth;
					}

					if (ShowNodeIcon && _imgListIcons.Images.Count > 0)
					{
						if ((node.HighlightIcon != -1) || (node.StandardIcon != -1) || (node.OpenedIcon != -1) || (node.OpenedHighlightIcon != -1))
						{
							rowCalc += iconImageWidth;
						}
					}

					rowLength = Math.Max(rowLength, rowCalc);
				}
			}

			// Fixed extras follow: the working area's left offset on both sides, 18 pixels (the
			// scrollbar width used in UpdateScrollBars), the root indent and a checkbox when
			// enabled. A level-2 node with Indent 19, text 60, glyph 9 and icon 16 needs 123; with
			// a 1-pixel border this becomes 143.
			rowLength += 2 * WorkingRectangle.Left;
			rowLength += 18;
			rowLength += _rootIndent;
			if (_checkBoxes)
			{
				rowLength += _visibleNodes.CheckBoxImageSize.Width;
			}

			return rowLength;
		}

		protected void ToggleExpandNode(ITreeNode node, bool recursively)
		{
			if (node.Opened)
			{
				CollapseNode(node);
			}
			else
			{
				ExpandNode(node, recursively);
			}
		}

		private void ExpandNode(ITreeNode node, bool recursively)
		{
			// A disabled node that is already open is left alone unless it has ID 0 or the call is
			// recursive.
			if (node.Disabled && node.Opened && node.ID != 0 && !recursively)
			{
				return;
			}

			// Redraw is switched off during the expansion so the many intermediate dirty flags
			// neither repaint nor rebuild. The previous value is restored, so nested recursive
			// calls keep it off until the outermost call finishes. The flags are then set once.
			bool redrawed = Redraw;
			Redraw = false;

			// ExpandChildren runs for a closed node, or for any node when not recursive. A
			// recursive pass then continues into the children at the next level.
			if (!node.Opened || !recursively)
			{
				((INode)node).ExpandChildren(node.Level);
			}

			if (recursively)
			{
				foreach (ITreeNode child in ((INode)node).GetChilds(node.Level + 1))
				{
					ExpandNode(child, true);
				}
			}

			Redraw = redrawed;

			DirtyVisibleNodes = true;
			DirtyView = true;
		}

		private void CollapseNode(ITreeNode node)
		{
			if (!node.Opened)
			{
				return;
			}

			// After collapsing, selected descendants that are now hidden are deselected. The
			// collapsed node may then be selected in their place.
			node.CollapseChildren();
			SelectParentOnCollapseImpl(node);

			DirtyVisibleNodes = true;
			DirtyView = true;
		}

		private void SelectParentOnCollapseImpl(ITreeNode node)
		{
			if (_document == null)
			{
				return;
			}

			bool deselected = false;
			foreach (ITreeNode n in _document.GetSelection())
			{
				// Each selected descendant of the collapsed node is deselected. Only if at least
				// one was, and SelectParentOnCollapse is on, is the collapsed node selected.
				if (((Node)node).IsChildNode(n))
				{
					((TreeNode)n).DeselectNode(true, -1);
					deselected = true;
				}
			}

			if (deselected && _selectParentOnCollapse)
			{
				// _addSelection makes SelectNode take its toggle-add path, which does not depend
				// on modifier keys or mouse state.
				_addSelection = true;
				SelectNode(node, 0, false);
				_addSelection = false;
			}
		}

		protected virtual bool ShowToolTip(VisibleNode vn)
		{
			string tip;
			string txt = GetNodeText(vn.Node);
			int textWidth = _activeStyle.GetTextWidth(txt, new DrawInfo(this, vn.Node));
			// When the text is clipped (it starts left of the area, runs past its right edge or is
			// wider than the outline space), the tooltip shows the full text; otherwise it shows
			// the node's ToolTip. At TextX 150 with width 60 and a right edge of 200, 210 >= 200,
			// so the text is used.
			if ((vn.TextX < 0) || ((vn.TextX + textWidth) >= WorkingRectangle.Right) || (textWidth > OutlineWidth - vn.TextX))
			{
				tip = txt;
			}
			else
			{
				tip = vn.Node.ToolTip;
			}

			// An empty tip returns false so the caller can turn the tooltip off.
			if (!string.IsNullOrEmpty(tip))
			{
				if (!_toolTipNode.Active)
				{
					_toolTipNode.Active = true;
				}

				_toolTipNode.SetToolTip(this, tip);
				return true;
			}

			return false;
		}

		internal bool Redraw
		{
			get { return _redraw; }
			// Redraw gates DirtyView, OnPaint and the lazy row rebuild, and is passed to both
			// scrollbars so they stop painting too. Callers restore the previous value rather than
			// forcing true.
			set
			{
				if (_redraw != value)
				{
					_redraw = value;
					_verSB.Redraw = value;
					_horSB.Redraw = value;
				}
			}
		}

		protected virtual bool IsFocused
		{
			get
			{
				return Focused;
			}
		}

		private void MoveSelectionByLine(ITreeNode currentSelection, bool isLastVisible, ScrollDirection direction)
		{
			if (currentSelection != null)
			{
				ITreeNode moveToNode = null;
				if (direction == ScrollDirection.Down)
				{
					moveToNode = _document.GetNextVisibleNode(currentSelection, true, _inverseOrder);
				}
				else if (direction == ScrollDirection.Up)
				{
					moveToNode = _document.GetPreviousVisibleNode(currentSelection, true, _inverseOrder);
				}

				if (moveToNode != null)
				{
					// In a multi-select mode with Ctrl held, arrows move only the active marker
					// and leave the selection as it is. Otherwise the target is selected, with
					// forceActive when Shift or Ctrl is held.
					if (this.SelectionMode.IsAnyOf(new Enum[] { SelectionMode.MultiSimple, SelectionMode.MultiExtended }) && (ModifierKeys == Keys.Control))
					{
						ActivateNode(moveToNode, ActiveColumnID);
					}
					else
					{
						SelectNode(moveToNode, ActiveColumnID, (Keys.Shift == ModifierKeys) || (Keys.Control == ModifierKeys));
					}

					// The view scrolls one small step when the old row was at the edge. If the old
					// row is off screen, the target is scrolled into view instead.
					VisibleNode vn = GetVisibleNode(currentSelection);
					if (vn != null)
					{
						if (isLastVisible)
						{
							_verSB.ScrollBy(direction, ScrollChange.Small);
						}
					}
					else
					{
						ScrollToNode(moveToNode as TreeNode, -1, false, false);
					}
				}
			}
			else
			{
				// With no active node, the first node after the root is selected.
				SelectNode(_document.RootNode.GetNextNode(true, true) as ITreeNode, ActiveColumnID, true);
			}

			DirtyView = true;
			DirtyVisibleNodes = true;
		}

		private void MoveSelectionByPage(ITreeNode selectedNode, ScrollDirection scrollDir)
		{
			if (selectedNode != null)
			{
				// An active node that is off screen is only scrolled into view. A visible one
				// jumps one row less than a whole page, so 7 whole rows move 6 nodes, keeping one
				// row of context.
				if (!IsNodeVisible(selectedNode))
				{
					ScrollToNode(selectedNode as TreeNode, -1, false, false);
				}
				else
				{
					int visibleCount = GetVisibleRowCount(true);
					int scrollDirection = scrollDir == ScrollDirection.Down ? 1 : -1;
					ITreeNode nodeOut = _document.GetVisibleNodeAtOffset(selectedNode, scrollDirection * --visibleCount, true, _inverseOrder);
					if (nodeOut != null)
					{
						SelectNode(nodeOut, ActiveColumnID, Keys.Shift == ModifierKeys);
						// If the new node lands off screen, the view scrolls by one large step,
						// which UpdateScrollBars sets to one row less than the partial-row count.
						if (!IsNodeVisible(nodeOut))
						{
							VisibleNode vn = GetVisibleNode(selectedNode);
							if (vn != null)
							{
								_verSB.ScrollBy(scrollDir, ScrollChange.Large);
							}
						}
					}
				}

				DirtyView = true;
				DirtyVisibleNodes = true;
			}
		}

		private void RemoveError()
		{
			if (_error != null)
			{
				_error.Hide();
				_error.Dispose();
				_error = null;
			}
		}

		internal Graphics GetLVGraphics(Graphics g = null)
		{
			// When no Graphics is passed, a new one is created and the caller must dispose it.
			// Either way the clip is set to WorkingRectangle, which changes the clip of a
			// passed-in OnPaint Graphics for all later drawing.
			if (g == null)
			{
				g = CreateGraphics();
			}

			g.SetClip(WorkingRectangle);
			return g;
		}

		internal virtual void UpdateColumns()
		{
		}

		internal bool SimpleMode
		{
			get
			{
				return _simpleModeEnabled;
			}

			set
			{
				// Simple mode hides node icons, and DrawVisibleNode and VisibleNode.Create leave
				// out the expand glyph. Turning it on sets the root indent to 3; turning it off
				// leaves that indent in place.
				_simpleModeEnabled = value;
				ShowNodeIcon = !value;

				if (value)
				{
					_rootIndent = 3;
				}
			}
		}

		internal void SuspendUpdate()
		{
			// Suspend first brings the rows up to date and then freezes them. The row cache counts
			// nested suspends, but this flag is a single bool that stops scrollbar updates until
			// ResumeUpdate.
			_isSuspended = true;
			_visibleNodes.Suspend();
		}

		internal void ResumeUpdate()
		{
			_isSuspended = false;
			_visibleNodes.Resume();
		}

		protected bool IsVerticalSBShown
		{
			get
			{
				return _showVerticalSB && _verSB.Visible;
			}
		}

		private bool IsHorizontalSBShown
		{
			get
			{
				return _showHorizontalSB && _horSB.Visible;
			}
		}

		protected int WidthOfVerticalSB
		{
			get
			{
				if (!IsVerticalSBShown)
				{
					return 0;
				}

				return _verSB.Width;
			}
		}

		private int HeightOfHorizontalSB
		{
			get
			{
				if (!IsHorizontalSBShown)
				{
					return 0;
				}

				return _horSB.Height;
			}
		}

		private bool IsNeedToScroll
		{
			get
			{
				bool result = false;
				if (UsedDocument != null)
				{
					// Scrolling is needed when more nodes are visible than rows fit, counting a
					// partial row. It is also needed when the counts are equal but the last row
					// fits only in part: with full 8 and whole 7, eight nodes need scrolling.
					int visHeightFull = GetVisibleRowCount(false);
					int visHeightWhole = GetVisibleRowCount(true);
					result = (visHeightFull < UsedDocument.VisibleCount) || ((visHeightFull == UsedDocument.VisibleCount) && (visHeightFull > visHeightWhole));
				}

				return result;
			}
		}

		internal virtual void UpdateScrollBars()
		{
			if (!Visible || _isSuspended)
			{
				return;
			}

			// The scrollbars' visibility is set before WorkingRectangle is read, because that
			// rectangle subtracts whichever scrollbars are shown.
			bool horSbIsVisibleEarlier = _horSB.Visible;

			_verSB.Visible = _showVerticalSB && IsNeedToScroll;
			_horSB.Visible = ShowHScrollbar;

			Rectangle wr = WorkingRectangle;
			if (_horSB.Visible)
			{
				// scroll bar width is fixed (const 18 px), same with _verSB.
				_horSB.Rect = new Rectangle(wr.Left, wr.Bottom, wr.Width, 18);

				// pixels
				_horSB.SmallChange = 10;

				// visible
				_horSB.LargeChange = wr.Width;

				// all
				_horSB.Maximum = WidthOfAllColumns;
			}
			else
			{
				// Hiding the horizontal scrollbar lets the vertical one grow downward, so a
				// repaint is requested. The horizontal position is reset to 0.
				if (horSbIsVisibleEarlier)
				{
					DirtyView = true; // v vertical sb now spans whole v-hor height
				}

				// reset Horizontal scroll to 0
				_horSB.Position = 0;
			}

			if (_verSB.Visible)
			{
				_verSB.Rect = new Rectangle(_activeBorder.Width + wr.Width, wr.Top, 18, wr.Height);

				// pixels
				_verSB.SmallChange = ItemHeight;

				// visible
				int visCount = this.GetVisibleRowCount(false);
				// A page is one row less than the partial-row count, in pixels; 8 rows of 18 give
				// 126. Maximum covers every visible document node.
				_verSB.LargeChange = (visCount > 0 ? visCount - 1 : 0) * ItemHeight;

				// all
				_verSB.Maximum = _document != null ? _document.VisibleCount * ItemHeight : 0;
			}
			else
			{
				// A hidden vertical scrollbar is reset only when there is no document.
				if (_document == null)
				{
					_verSB.Position = 0;
					_verSB.Maximum = 0;
				}
			}
		}

		internal virtual bool ShowHScrollbar
		{
			get
			{
				if (_showHorizontalSB)
				{
					// The horizontal scrollbar is wanted only when it is allowed and the widest
					// row is wider than the working area.
					return WorkingRectangle.Width < OccupiedSize.Width;
				}

				return false;
			}
		}

		private void Document_VisibleCountChanged(object sender, EventArgs e)
		{
			// After the visible count changes, the rows are rebuilt and the scroll range
			// recomputed. A position past the new end is moved back to the last full page, or to 0
			// when everything fits: 5 nodes give Maximum 90, and with 7 whole rows of 18, 90 - 126
			// < 0 resets to 0.
			DirtyVisibleNodes = true;
			_verSB.Maximum = _document.VisibleCount * ItemHeight;
			if (_verSB.Position > _verSB.Maximum)
			{
				int visibleHeight = GetVisibleRowCount(true) * ItemHeight;
				if (_verSB.Maximum - visibleHeight < 0)
				{
					_verSB.Position = 0;
				}
				else
				{
					_verSB.Position = _verSB.Maximum - visibleHeight;
				}
			}

			_horSB.Maximum = WidthOfAllColumns;
		}

		bool IListViewBase.Visible
		{
			get { return Visible; }
			set { Visible = value; }
		}

		bool IListViewBase.Enabled
		{
			get { return Enabled; }
			set { Enabled = value; }
		}

		/// <summary>
		/// Lets a caller hand OnDoubleClick a row it has already hit-tested, instead of hit-testing
		/// the last click point again.
		/// </summary>
		protected class ListControlMouseEventArgs : EventArgs
		{
			private readonly VisibleNode vn;

			public ListControlMouseEventArgs(VisibleNode vn)
			{
				this.vn = vn;
			}

			public VisibleNode NodeUnderMouse
			{
				get
				{
					return vn;
				}
			}
		}

		/// <summary>
		/// Bundles the view, node and column that the visual style needs to draw one cell and to
		/// ask about selection, enabled state and focus.
		/// </summary>
		internal class DrawInfo
		{
			private readonly ListViewBase _view;
			private readonly TreeNode _node;
			private readonly ColumnNode _column;

			private DrawInfo(ListViewBase view)
			{
				_view = view;
				_node = null;
				_column = null;
			}

			public DrawInfo(ListViewCombo combo)
			{
				_view = combo;
				_node = null;
				_column = null;
			}

			/// <summary>
			/// Without an explicit column, a ListViewBox supplies the first entry of its
			/// RootColumn, so styles still see a column. Other views get a null column.
			/// </summary>
			public DrawInfo(ListViewBase view, ITreeNode node)
				: this(view)
			{
				_node = (TreeNode)node;
				_column = null;

				if (view is ListViewBox)
				{
					_column = ((ListViewBox)view).RootColumn[0] as ColumnNode;
				}
			}

			public DrawInfo(ListViewBase view, ITreeNode node, IColumnNode column)
				: this(view)
			{
				_node = (TreeNode)node;
				_column = (ColumnNode)column;
			}

			public TreeNode Node
			{
				get { return _node; }
			}

			public ColumnNode Column
			{
				get { return _column; }
			}

			public ListViewBase View
			{
				get { return _view; }
			}

			public bool IsCellSelected
			{
				// With a column, selection is asked of the view per column. Without one, the
				// node's own Selected flag is used. No node and no column means not selected.
				get
				{
					bool cellSelected = false;
					if (_column != null)
					{
						cellSelected = _view.IsNodeSelected(_node, _column.ID);
					}
					else if (_node != null)
					{
						cellSelected = _node.Selected;
					}

					return cellSelected;
				}
			}

			public bool IsCellEnabled
			{
				get
				{
					return _view.IsNodeEnabled(_node, (_column != null) ? _column.ID : 0);
				}
			}

			public bool IsViewFocused
			{
				get
				{
					return _view.IsFocused;
				}
			}

			public bool IsLastColumn
			{
				get
				{
					// A null column counts as the last one.
					return (_column == null) || (_column.GetNextNode(true, true) == null);
				}
			}
		}

		/// <summary>
		/// One on-screen row. It holds the row index within the visible window, the tree-line bits,
		/// cached text and icon positions, a lazily made checkbox, and the area hit by the last hit
		/// test.
		/// </summary>
		protected internal class VisibleNode : IDisposable
		{
			private readonly ListViewBase _view;
			private readonly VisibleNodes _visibleNodes;
			private readonly ITreeNode _node;
			private readonly Common.Errors _errors;
			private int _rowIndex;
			private int _columnID;
			private ClickArea _clickArea;
			private System.Collections.BitArray _lines;
			private InnerCheckBox _checkBox;

			internal VisibleNode(ListViewBase view, ITreeNode node)
			{
				_view = view;
				_node = node;

				_visibleNodes = view._visibleNodes;
				_rowIndex = -1;
				_columnID = -1;
				_clickArea = ClickArea.None;
				_checkBox = InnerCheckBox.Empty;
				IconX = 0;
				TextX = 0;
				_lines = null;
				// Node errors come from the node when it is a TreeNodeExt2; any other node gets an
				// empty error list.
				_errors = new Torvodex.ListControls.Common.Errors(view, node, node is TreeNodeExt2 ? ((TreeNodeExt2)node).Errors : new Common.EmptyEnumerable<ErrorDescription>());
			}

			/// <summary>
			/// The copy shares the source's line bits, checkbox and error objects rather than
			/// duplicating them.
			/// </summary>
			public VisibleNode(VisibleNode source)
			{
				_view = source._view;
				_node = source._node;
				_rowIndex = source._rowIndex;
				_columnID = source._columnID;
				_clickArea = source._clickArea;
				_checkBox = source._checkBox;
				IconX = source.IconX;
				TextX = source.TextX;
				_lines = source._lines;
				_errors = source._errors;
			}

			public void Dispose()
			{
				_errors.Dispose();
			}

			/// <summary>
			/// The rectangle is computed on every read from the current working area, root indent,
			/// level, indent and horizontal scroll. Its y is the working top + row index *
			/// ItemHeight, for example 21 + 3 * 18 = 75. Width is OutlineWidth no matter how far x
			/// is indented.
			/// </summary>
			public Rectangle Rect
			{
				get
				{
					Rectangle workingRect = _view.WorkingRectangle;
					int treeNodeShift = workingRect.X + _view._rootIndent + _node.Level * _view._indent;
					int x = treeNodeShift - _view._horSB.Position;
					int y = workingRect.Y + _rowIndex * (_view._rowHeight + _view.RowLinesWidth);
					int width = _view.OutlineWidth;
					int height = _view._rowHeight;
					return new Rectangle(x, y, width, height);
				}
			}

			public int ColumnID
			{
				get { return _columnID; }
				set { _columnID = value; }
			}

			public ClickArea ClickArea
			{
				get { return _clickArea; }
				set { _clickArea = value; }
			}

			public ITreeNode Node
			{
				get { return _node; }
			}

			protected internal Torvodex.ListControls.Common.Errors Errors
			{
				get
				{
					return _errors;
				}
			}

			public BitArray Lines
			{
				get { return _lines; }
			}

			internal InnerCheckBox CheckBox
			{
				// The checkbox is created on first read while checkboxes are enabled, and reset to
				// Empty when they are turned off.
				get
				{
					if (_view.CheckBoxes)
					{
						if (_checkBox == InnerCheckBox.Empty)
						{
							_checkBox = new InnerCheckBox(this, new CheckStateProvider(this.Node));
						}
					}
					else
					{
						_checkBox = InnerCheckBox.Empty;
					}

					return _checkBox;
				}
			}

			private sealed class CheckStateProvider : InnerCheckBox.ICheckStateProvider
			{
				private readonly ITreeNode node;

				public CheckStateProvider(ITreeNode node)
				{
					this.node = node;
				}

				public CheckState GetState()
				{
					CheckState st;
					switch (node.CheckState)
					{
						case CheckboxState.Unchecked:
							st = CheckState.Unchecked;
							break;
						case CheckboxState.Checked:
							st = CheckState.Checked;
							break;
						case CheckboxState.SemiChecked:
							st = CheckState.Indeterminate;
							break;
						default:
							// A node state outside the three known values throws instead of
							// guessing.
							throw new ArgumentException(string.Format("{0}: unsupported checkbox state", node.CheckState));
					}

					return st;
				}
			}

			internal Point GetMousePosition()
			{
				return _view.PointToClient(MousePosition);
			}

			internal int TextX { get; set; }

			internal int IconX { get; set; }

			internal void SetClickArea(Point pt)
			{
				// The area is None for disabled nodes and for points outside the row vertically.
				// Otherwise the segments are tested from left to right: left of the glyph gives
				// None, then the glyph, checkbox and icon, and anything further right is NodeText.
				_clickArea = ClickArea.None;
				Rectangle nodeRect = Rect;
				Torvodex.ListControls.Common.Segment nodeArea = new Torvodex.ListControls.Common.Segment(nodeRect.Top, nodeRect.Height);
				if (!_node.Disabled && nodeArea.Contains(pt.Y))
				{
					// The expand segment has zero width for root nodes when root tree lines are off,
					// matching where the glyph is drawn.
					Torvodex.ListControls.Common.Segment expandSymbol = new Torvodex.ListControls.Common.Segment(nodeRect.Left, (_view.TreeLinesForRootItem || _node.Level != 0) ? _visibleNodes.PlusMinusImageSize.Width : 0);
					Torvodex.ListControls.Common.Segment checkBox = new Torvodex.ListControls.Common.Segment(this._checkBox.Rect.Left, _view._checkBoxes && _node.HasCheckBox ? _visibleNodes.CheckBoxImageSize.Width : 0);
					// The icon's hit width counts only when StandardIcon is set and icons are
					// shown. For other nodes, clicks there fall through to NodeText.
					Torvodex.ListControls.Common.Segment icon = new Torvodex.ListControls.Common.Segment(IconX, (_node.StandardIcon != -1 && _view.ShowNodeIcon ? _view._imgListIcons.ImageSize.Width : 0));
					if (pt.X < expandSymbol.Beginning)
					{
						_clickArea = ClickArea.None;
					}
					else if (expandSymbol.Contains(pt.X))
					{
						_clickArea = ClickArea.Expand;
					}
					else if (checkBox.Contains(pt.X))
					{
						_clickArea = ClickArea.CheckBox;
					}
					else if (icon.Contains(pt.X))
					{
						_clickArea = ClickArea.Icon;
					}
					else
					{
						_clickArea = ClickArea.NodeText;
					}
				}
			}

			internal static Image GetImage(CheckState state)
			{
				return VisibleNodes.GetImage(state);
			}

			internal void Invalidate(Rectangle r)
			{
				// Any invalidation inside a row repaints the whole view. The rectangle is not
				// used.
				_view.DirtyView = true;
			}

			internal void OnMouseMove(Point pt)
			{
				Common.Error err;
				if (_errors.TryGet(_columnID, out err))
				{
					err.OnMouseMove(pt);
				}
			}

			internal bool HasInnerControl(int columnId, ColumnType colType)
			{
				bool result = false;
				if (_node is TreeNodeExt2)
				{
					result = ((TreeNodeExt2)_node).GetColumnType(columnId) == colType;
				}

				return result;
			}

			public override bool Equals(object obj)
			{
				VisibleNode other = obj as VisibleNode;
				if (other == null)
				{
					return false;
				}

				// Rows are equal when they refer to the same node object and the same column.
				return object.ReferenceEquals(Node, other.Node) && (ColumnID == other.ColumnID);
			}

			public override int GetHashCode()
			{
				return base.GetHashCode();
			}

			internal static VisibleNode Create(ListViewBase view, TreeNode node, int visibleIndex)
			{
				int treeNodeShift = view.WorkingRectangle.X + view._rootIndent + node.Level * view._indent;
				int x = treeNodeShift - view._horSB.Position;

				VisibleNode res = new VisibleNode(view, node);
				res._rowIndex = visibleIndex;
				// Lines has one bit per depth from 0 to the node's level. Walking up, the bit at
				// parent level + 1 is set when that ancestor link has a later visible sibling. For
				// a level-2 node: bit 2 for its own siblings, bit 1 for its parent's and bit 0 for
				// its level-0 ancestor's.
				res._lines = new BitArray(node.Level + 1, false);

				INode curr;
				for (curr = node; curr.Parent != null; curr = curr.Parent)
				{
					foreach (INode anotNode in curr.Parent.GetChilds(false, curr.Index + 1, curr.Parent.ChildCount))
					{
						if (!anotNode.Visible)
						{
							continue;
						}

						res._lines[curr.Parent.Level + 1] = true;
						break;
					}
				}

				// In inverse order, a parent whose parent's ID is not 0 also gets its own level's
				// bit, so a line continues up to its children above it.
				if (view._inverseOrder && node.IsParent && node.Parent.ID != 0)
				{
					res._lines[node.Level] = true;
				}

				if (!view.TreeLinesForRootItem)
				{
					res._lines[0] = false;
				}

				// TextX builds up left to right from the indented x: glyph, checkbox, icon and
				// row-line gap. With x 20, glyph 9, checkbox 13 and icon 16, the checkbox sits at
				// 29, IconX at 42 and TextX at 58.
				res.TextX = x;

				if (!view.SimpleMode)
				{
					if (view.TreeLinesForRootItem || node.Level != 0)
					{
						res.TextX += view._visibleNodes.PlusMinusImageSize.Width;
					}
				}

				res._checkBox.Left = res.TextX;

				if (view._checkBoxes)
				{
					if (node.HasCheckBox)
					{
						res.TextX += view._visibleNodes.CheckBoxImageSize.Width;
					}
				}

				res.IconX = res.TextX;

				// The icon width is reserved whenever the image list has images, whatever the
				// node's own icon index.
				if (view.ShowNodeIcon && view._imgListIcons.Images.Count > 0)
				{
					res.TextX += view._imgListIcons.ImageSize.Width;
				}

				if (RowLinesMode.Node == view.RowLinesMode)
				{
					res.TextX += view._activeStyle.RowLinesWidth;
				}

				return res;
			}
		}

		/// <summary>
		/// Lazy cache of on-screen rows. Every public read calls EnsureUpdated, which rebuilds only
		/// when the cache is dirty, Redraw is on and no suspend is pending. Otherwise the existing
		/// list is returned as it is.
		/// </summary>
		[DebuggerDisplay("VisibleNodes: Count:{_nodes.Count}")]
		protected class VisibleNodes : IEnumerable<VisibleNode>, IDisposable
		{
			private readonly ListViewBase _view;
			private readonly List<VisibleNode> _nodes;
			private int _suspended;
			private bool _dirty;
			private Size _plusMinusImageSize;
			private Size _checkBoxImageSize;

			public VisibleNodes(ListViewBase view)
			{
				_view = view;
				_nodes = new List<VisibleNode>();
			}

			public void Dispose()
			{
			}

			internal bool IsDirty
			{
				get { return _dirty; }
				set { _dirty = value; }
			}

			private bool Redraw
			{
				get { return _view.Redraw; }
			}

			internal VisibleNode First
			{
				get
				{
					EnsureUpdated();
					return _nodes.Count > 0 ? _nodes[0] : null;
				}
			}

			internal VisibleNode Last
			{
				get
				{
					EnsureUpdated();
					return _nodes.Count > 0 ? _nodes[_nodes.Count - 1] : null;
				}
			}

			internal ITreeNode FirstNode
			{
				get
				{
					EnsureUpdated();
					return (First != null) ? First.Node : null;
				}
			}

			internal ITreeNode LastNode
			{
				get
				{
					EnsureUpdated();
					return (Last != null) ? Last.Node : null;
				}
			}

			internal Size PlusMinusImageSize
			{
				get
				{
					// The glyph size is read from the Plus image on first use and then kept for
					// later reads.
					if (_plusMinusImageSize == Size.Empty)
					{
						_plusMinusImageSize = this.GetImage(PlusMinus.Plus).Size;
					}

					return _plusMinusImageSize;
				}
			}

			internal Size CheckBoxImageSize
			{
				get
				{
					if (_checkBoxImageSize == Size.Empty)
					{
						_checkBoxImageSize = GetImage(CheckState.Checked).Size;
					}

					return _checkBoxImageSize;
				}
			}

			private void EnsureUpdated()
			{
				// While Redraw is off or a suspend is pending, the dirty flag stays set, so the
				// rebuild happens on the first read after both clear.
				if (!IsDirty || !Redraw || _suspended != 0)
				{
					return;
				}

				Clear();
				CreateVisibleNodes(_view.UsedDocument as ListDocBase);
				IsDirty = false;
			}

			private void Clear()
			{
				foreach (VisibleNode vn in _nodes)
				{
					vn.Dispose();
				}

				_nodes.Clear();
			}

			private void CreateVisibleNodes(ListDocBase document)
			{
				if (document == null)
				{
					return;
				}

				// The first row is the scroll position rounded up to whole items, for example (40
				// + 17) / 18 = 3. The count includes a partial last row. Without scrolling the
				// window starts at 0.
				int visCount = _view.GetVisibleRowCount(false);
				int startVisInx = _view.IsNeedToScroll ? ((_view._verSB.Position + _view.ItemHeight - 1) / _view.ItemHeight) : 0;
				var visibleNodes = document.GetVisibleNodes(null, visCount, startVisInx, _view.InvertHierarchy);

				int currIdx = 0;
				// Hidden nodes are skipped without advancing currIdx, so row indexes stay
				// contiguous and match screen rows.
				foreach (TreeNode aVisibleNode in visibleNodes)
				{
					if (aVisibleNode.Visible)
					{
						VisibleNode _vn = VisibleNode.Create(_view, aVisibleNode, currIdx);
						_nodes.Add(_vn);
						currIdx++;
					}
				}
			}

			internal VisibleNode Get(Point pt)
			{
				VisibleNode result = null;
				Rectangle r = _view.WorkingRectangle;
				if (pt.Y >= r.Y)
				{
					// The row index comes from the point's y alone: (60 - 21) / 18 = 2. Points
					// above the working area or past the last row give null, and x is not checked
					// here.
					int idx = (pt.Y - r.Y) / _view.ItemHeight;
					EnsureUpdated();
					if (idx < _nodes.Count)
					{
						result = _nodes[idx];
					}
				}

				if (result != null)
				{
					// The row found is shared with every other caller, so its column and click
					// area are overwritten on each hit test.
					result.ColumnID = 0;
					result.SetClickArea(pt);
				}

				return result;
			}

			internal VisibleNode Get(ITreeNode node)
			{
				VisibleNode result = null;
				if (node != null)
				{
					EnsureUpdated();
					// A row matches when the node has the same ID and is also equal to it.
					result = _nodes.FirstOrDefault(vnode => vnode.Node != null && vnode.Node.ID == node.ID && vnode.Node.Equals(node));
				}

				return result;
			}

			internal bool IsFirst(ITreeNode node)
			{
				return IsAtIndex(node, 0);
			}

			internal bool IsLast(ITreeNode node)
			{
				return IsAtIndex(node, _nodes.Count - 1);
			}

			/// <summary>
			/// Reads the current list without calling EnsureUpdated. Out-of-range indexes,
			/// including -1 for an empty list, give false.
			/// </summary>
			private bool IsAtIndex(ITreeNode node, int index)
			{
				bool result = false;
				if (node != null && _nodes.Count > 0 && index >= 0 && index < _nodes.Count)
				{
					ITreeNode n = _nodes[index].Node;
					result = (n.ID == node.ID) && (n.Equals(node));
				}

				return result;
			}

			internal void Suspend()
			{
				EnsureUpdated();
				_suspended++;
			}

			/// <summary>
			/// Each Resume undoes one Suspend. The list is rebuilt at once only when invokeUpdate
			/// is set and no suspend remains; otherwise it waits for the next read.
			/// </summary>
			internal void Resume(bool invokeUpdate = false)
			{
				_suspended--;
				if (invokeUpdate)
				{
					if (_suspended == 0)
					{
						EnsureUpdated();
					}
				}
			}


			internal static Image GetImage(CheckState state)
			{
				Torvodex.Common.Controls.CommonImages imgIndex;
				switch (state)
				{
					case CheckState.Checked:
						imgIndex = Torvodex.Common.Controls.CommonImages.CheckBoxChecked;
						break;
					case CheckState.Unchecked:
						imgIndex = Torvodex.Common.Controls.CommonImages.CheckBoxUnchecked;
						break;
					case CheckState.Indeterminate:
						imgIndex = Torvodex.Common.Controls.CommonImages.CheckBoxSemiChecked;
						break;
					default:
						throw new ArgumentException(string.Format("{0}: Unsupported CheckState value", state));
				}

				return CommonImageManager.Singleton.GetImage(imgIndex);
			}

			internal Image GetImage(PlusMinus state)
			{
				Torvodex.Common.Controls.CommonImages imgIndex;
				// The No and System appearances use the classic plus/minus glyphs, and every other
				// style uses the explorer-style pair.
				if (_view.Appearance.IsAnyOf(new Enum[] { XPStyle.No, XPStyle.System }))
				{
					imgIndex = state == PlusMinus.Plus ? Torvodex.Common.Controls.CommonImages.Plus : Torvodex.Common.Controls.CommonImages.Minus;
				}
				else
				{
					imgIndex = state == PlusMinus.Plus ? Torvodex.Common.Controls.CommonImages.ExplorerPlus : Torvodex.Common.Controls.CommonImages.ExplorerMinus;
				}

				return CommonImageManager.Singleton.GetImage(imgIndex);
			}

			public int Count
			{
				get
				{
					EnsureUpdated();
					return _nodes.Count;
				}
			}

			public VisibleNode this[int idx]
			{
				get
				{
					EnsureUpdated();
					return _nodes[idx];
				}
			}

			public IEnumerator<VisibleNode> GetEnumerator()
			{
				EnsureUpdated();
				return _nodes.GetEnumerator();
			}

			System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
			{
				EnsureUpdated();
				return _nodes.GetEnumerator();
			}
		}
	}
}
