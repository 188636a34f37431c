// Drawing styles of the list views: colours, fonts and the painting of rows, tree lines, selection,
// text and check boxes.
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Torvodex.Common.Controls;

namespace Torvodex.ListControls.Styles
{
	/// <summary>The look of a view; one instance per view.</summary>
	public abstract class VisualStyle : IDisposable
	{
		/// <summary>
		/// The style's name; it changes only through SetStyle, and the constructor does not read it
		/// to choose any colour.
		/// </summary>
		private XPStyle _name;

		protected VisualStyle(XPStyle name)
		{
			// Every colour and the font start from system colours or the static defaults of
			// AbstractVisualStyle; all are settable, so a view can change any of them after
			// construction.
			_name = name;
			FallbackStyle = XPStyle.Standard;
			BackColor = SystemColors.Window;
			BackColorDisabled = SystemColors.Control;
			// The same Font object as AbstractVisualStyle.ViewFont is assigned, not a copy.
			Font = AbstractVisualStyle.ViewFont;
			// Only the colours of the shared brushes are kept; each drawing method below builds
			// and disposes its own brush or pen from them.
			ItemBrushColor = AbstractVisualStyle.ItemFontBrush.Color;
			ItemBrushColorSelected = AbstractVisualStyle.ItemFontBrushSelected.Color;
			ItemBrushColorDisabled = AbstractVisualStyle.ItemFontBrushDisabled.Color;
			SelectionColor = AbstractVisualStyle.SelectionBrush.Color;
			RowLinesColor = AbstractVisualStyle.ViewRowLinesColor;
			TreeLinesColor = AbstractVisualStyle.ViewTreeLinesColor;
			RowLinesWidth = 1;
			FocusPenColor = SystemColors.ControlDark;
			FocusPenDashStyle = DashStyle.Dot;
		}

		/// <summary>Creates the style of the given name.</summary>
		public static VisualStyle Create(XPStyle style)
		{
			// Whatever name is given, the result is an AbstractVisualStyle; the name only sets
			// Name.
			return new AbstractVisualStyle(style);
		}

		public XPStyle Name { get { return _name; } }
		public XPStyle FallbackStyle { get; set; }
		public Color BackColor { get; set; }
		public Color BackColorDisabled { get; set; }
		public Font Font { get; set; }
		public Color ItemBrushColor { get; set; }
		public Color ItemBrushColorSelected { get; set; }
		public Color ItemBrushColorDisabled { get; set; }
		public Color SelectionColor { get; set; }
		public Color RowLinesColor { get; set; }
		public int RowLinesWidth { get; set; }
		public Color TreeLinesColor { get; set; }
		public Color FocusPenColor { get; set; }
		public DashStyle FocusPenDashStyle { get; set; }

		/// <summary>
		/// A new brush is made on each read, so every caller owns the brush it gets.
		/// </summary>
		public SolidBrush ItemBrush { get { return new SolidBrush(ItemBrushColor); } }

		/// <summary>Changes the style; true when it changed.</summary>
		public bool SetStyle(XPStyle style)
		{
			// An equal name returns false and leaves the style untouched.
			if (_name == style) return false;
			_name = style;
			return true;
		}

		public virtual void DrawBackground(Graphics g, Control view)
		{
			// Fills the whole client area: BackColor when the view is enabled, BackColorDisabled
			// otherwise.
			using (SolidBrush b = new SolidBrush(view.Enabled ? BackColor : BackColorDisabled))
				g.FillRectangle(b, view.ClientRectangle);
		}

		internal virtual void DrawBackground(Graphics g, ListViewBase.DrawInfo info, Rectangle rect)
		{
			// Only a disabled cell of a node is painted here; enabled cells and rows without a
			// node keep the view background.
			if (info.Node != null && !info.IsCellEnabled)
				using (SolidBrush b = new SolidBrush(BackColorDisabled)) g.FillRectangle(b, rect);
		}

		public virtual void DrawTreeLine(Graphics g, int x1, int y1, int x2, int y2)
		{
			// Tree lines are always dotted, whatever FocusPenDashStyle holds.
			using (Pen p = new Pen(TreeLinesColor) { DashStyle = DashStyle.Dot })
				g.DrawLine(p, x1, y1, x2, y2);
		}

		internal virtual void DrawRowLine(Graphics g, ListViewBase.DrawInfo info, Rectangle rect)
		{
			// The line runs from rect's top-left to its bottom-right corner, so a rect of zero
			// height gives a horizontal row line.
			using (Pen p = new Pen(RowLinesColor, RowLinesWidth))
				g.DrawLine(p, rect.Left, rect.Top, rect.Right, rect.Bottom);
		}

		internal virtual void DrawSelection(Graphics g, ListViewBase.DrawInfo info, Rectangle rect)
		{
			// An unselected cell gets no fill and no focus rectangle.
			if (!info.IsCellSelected) return;
			// Without focus the selection is drawn in ControlLight instead of SelectionColor.
			Color c = info.IsViewFocused ? SelectionColor : SystemColors.ControlLight;
			using (SolidBrush b = new SolidBrush(c)) g.FillRectangle(b, rect);
			// Width and height are reduced by one because DrawRectangle covers one pixel more than
			// its size; this keeps the outline inside rect.
			if (info.IsViewFocused && info.Node != null && info.Node.Active)
				using (Pen p = new Pen(FocusPenColor) { DashStyle = FocusPenDashStyle })
					g.DrawRectangle(p, rect.X, rect.Y, rect.Width - 1, rect.Height - 1);
		}

		internal virtual void DrawText(Graphics g, ListViewBase.DrawInfo info, Rectangle rect)
		{
			// Column ID 0 is the node text column: a TreeNodeExt shows its column text only for
			// other IDs, and a missing node gives empty text.
			string text = info.Node == null ? string.Empty : (info.Column != null && info.Column.ID != 0 && info.Node is TreeNodeExt
				? ((TreeNodeExt)info.Node).GetColumnText(info.Column.ID) : info.Node.Text);
			// Disabled wins over selection; a selected cell in an unfocused view keeps
			// ItemBrushColor over its ControlLight fill.
			Color c = !info.IsCellEnabled ? ItemBrushColorDisabled : (info.IsCellSelected && info.IsViewFocused ? ItemBrushColorSelected : ItemBrushColor);
			// NoPrefix keeps an ampersand literal, and EndEllipsis cuts text that does not fit.
			TextRenderer.DrawText(g, text ?? string.Empty, Font, rect, c, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix);
		}

		internal virtual void DrawCheckBox(Graphics g, InnerCheckBox box)
		{
			ButtonState st = box.State == CheckState.Checked ? ButtonState.Checked : ButtonState.Normal;
			if (box.IsPushed) st |= ButtonState.Pushed;
			Rectangle r = box.Rect;
			// The 13×13 box is centred vertically: for a row of height 21 its top is r.Y + 4.
			ControlPaint.DrawCheckBox(g, r.X + 1, r.Y + (r.Height - 13) / 2, 13, 13, st | ButtonState.Flat);
			if (box.State == CheckState.Indeterminate)
				g.FillRectangle(Brushes.Gray, r.X + 4, r.Y + (r.Height - 13) / 2 + 3, 7, 7);
		}

		internal virtual int GetTextWidth(string text, ListViewBase.DrawInfo info)
		{
			// The width uses the style Font with no size limit and the same NoPrefix flag as
			// DrawText, so ampersands count as characters.
			return TextRenderer.MeasureText(text ?? string.Empty, Font, Size.Empty, TextFormatFlags.NoPrefix).Width;
		}

		public virtual void Dispose()
		{ }
	}

	/// <summary>The default style; holds the default colours and fonts.</summary>
	public class AbstractVisualStyle : VisualStyle
	{
		/// <summary>
		/// These brushes are shared by every style and node style; disposing one affects all users.
		/// </summary>
		public static readonly SolidBrush ItemFontBrush = new SolidBrush(SystemColors.WindowText);
		public static readonly SolidBrush ItemFontBrushSelected = new SolidBrush(SystemColors.HighlightText);
		public static readonly SolidBrush ItemFontBrushDisabled = new SolidBrush(SystemColors.GrayText);
		public static readonly SolidBrush SelectionBrush = new SolidBrush(SystemColors.Highlight);
		public static readonly Font ViewFont = Control.DefaultFont;
		public static readonly Color ViewRowLinesColor = SystemColors.ControlLight;
		public static readonly Color ViewTreeLinesColor = SystemColors.GrayText;

		public AbstractVisualStyle(XPStyle name)
			: base(name)
		{ }
	}
}

namespace Torvodex.ListControls
{
	/// <summary>Style of single nodes.</summary>
	public interface INodeStyle
	{
		bool IsValid { get; }
		Brush Background { get; }
		Font Font { get; }
		SolidBrush TextBrush { get; }
		SolidBrush TextBrushSelected { get; }
		SolidBrush TextBrushDisabled { get; }
		HorizontalAlignment TextHorizontalAlignment { get; }
	}

	/// <summary>Base of node styles.</summary>
	public abstract class AbstractNodeStyle
	{
		/// <summary>
		/// Defaults: valid, no own background (null), the view font, the shared brushes and left
		/// alignment; subclasses override only what they change.
		/// </summary>
		public virtual bool IsValid { get { return true; } }
		public virtual Brush Background { get { return null; } }
		public virtual Font Font { get { return Styles.AbstractVisualStyle.ViewFont; } }
		public virtual SolidBrush TextBrush { get { return Styles.AbstractVisualStyle.ItemFontBrush; } }
		public virtual SolidBrush TextBrushSelected { get { return Styles.AbstractVisualStyle.ItemFontBrushSelected; } }
		public virtual SolidBrush TextBrushDisabled { get { return Styles.AbstractVisualStyle.ItemFontBrushDisabled; } }
		public virtual HorizontalAlignment TextHorizontalAlignment { get { return HorizontalAlignment.Left; } }
	}
}
