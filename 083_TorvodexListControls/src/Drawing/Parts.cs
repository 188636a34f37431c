// Parts of a list view: border, caption, scroll bars, node tool tip, quick search and the check box
// drawn in a row.
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Torvodex.ListControls.Styles;

namespace Torvodex.ListControls.Borders
{
	/// <summary>The border drawn around a view.</summary>
	public class Border : IDisposable
	{
		/// <summary>
		/// Current style; Width and Draw both branch on it, and SetBorder is the only way to change
		/// it after construction.
		/// </summary>
		private BorderStyle _style;

		/// <summary>
		/// Protected, so code outside the class hierarchy gets instances through Create; the line
		/// colour starts at the system dark control colour.
		/// </summary>
		protected Border(BorderStyle style)
		{
			_style = style;
			LineColor = DefaultLineColor;
		}

		public static Border Create(BorderStyle style)
		{
			return new Border(style);
		}

		public BorderStyle Name { get { return _style; } }
		public Color LineColor { get; set; }
		public Color DefaultLineColor { get { return SystemColors.ControlDark; } }

		public int Width
		{
			// Pixels the border takes on each side: 0 for None, 2 for Fixed3D, 1 for any other
			// style such as FixedSingle.
			get { return _style == BorderStyle.None ? 0 : (_style == BorderStyle.Fixed3D ? 2 : 1); }
		}

		/// <summary>Changes the style; true when it changed.</summary>
		public bool SetBorder(BorderStyle style)
		{
			// Returns false and leaves the style as it is when the new style equals the current
			// one, so the caller learns whether anything changed.
			if (_style == style) return false;
			_style = style;
			return true;
		}

		public void Draw(Graphics g, Rectangle rect, bool focused)
		{
			// Fixed3D draws the system sunken 3D frame; FixedSingle draws a 1-pixel rectangle in
			// LineColor, with width and height reduced by one because a 1-pixel pen on
			// DrawRectangle covers one extra pixel to the right and bottom; None draws nothing.
			if (_style == BorderStyle.Fixed3D)
				ControlPaint.DrawBorder3D(g, rect, Border3DStyle.Sunken);
			else if (_style == BorderStyle.FixedSingle)
				using (Pen p = new Pen(LineColor)) g.DrawRectangle(p, rect.X, rect.Y, rect.Width - 1, rect.Height - 1);
		}

		public void Dispose()
		{ }
	}
}

namespace Torvodex.ListControls
{
	/// <summary>The caption bar at the top of a view.</summary>
	public class Caption : IDisposable
	{
		private readonly Control _view;
		/// <summary>
		/// The bar is 20 pixels high unless Height is set; EffectiveHeight reports 0 while the
		/// caption is hidden.
		/// </summary>
		private int _height = 20;

		public Caption(Control view)
		{
			_view = view;
			// Colours and font start from the shared list view defaults, and each can be replaced
			// per caption.
			BackColor = ListViewDefaults.CaptionBrush.Color;
			TextColor = ListViewDefaults.CaptionFontBrush.Color;
			Font = ListViewDefaults.CaptionFont;
			IconIndex = -1;
			Text = string.Empty;
		}

		public bool IsVisible { get; set; }
		public Color BackColor { get; set; }
		public Color TextColor { get; set; }
		public Font Font { get; set; }
		public string Text { get; set; }
		public int IconIndex { get; set; }

		public int Height
		{
			get { return _height; }
			set { _height = value; }
		}

		/// <summary>Height taken in the view (0 when hidden).</summary>
		public int EffectiveHeight { get { return IsVisible ? _height : 0; } }

		public void Draw(Graphics g)
		{
			if (!IsVisible) return;
			// The bar fills the full client width of the owning control from its top edge, _height
			// pixels tall.
			Rectangle r = new Rectangle(0, 0, _view.ClientSize.Width, _height);
			using (SolidBrush b = new SolidBrush(BackColor)) g.FillRectangle(b, r);
			// Shrinks the text area by 3 pixels on the left and right; the text is centred
			// vertically and cut with an ellipsis when too long.
			r.Inflate(-3, 0);
			TextRenderer.DrawText(g, Text, Font, r, TextColor, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
		}

		public void Dispose()
		{ }
	}

	/// <summary>A scroll bar of a view: position in pixels from 0 to Maximum.</summary>
	public abstract class Scrollbar : Control
	{
		/// <summary>
		/// The wrapped WinForms scroll bar only displays the state; _maximum, _position and the
		/// change sizes are the values that count, and Sync copies them into it.
		/// </summary>
		private readonly ScrollBar _bar;
		private int _maximum;
		private int _position;
		private int _largeChange = 1;
		private int _smallChange = 1;

		protected Scrollbar(ScrollBar bar)
		{
			_bar = bar;
			_bar.Dock = DockStyle.Fill;
			// User scrolling on the wrapped bar goes through SetPosition, so its value is clamped
			// and raises this class's Scroll event like a position set in code.
			_bar.Scroll += (s, e) => SetPosition(e.NewValue, e.Type);
			Controls.Add(_bar);
			Redraw = true;
		}

		/// <summary>
		/// Raised only from SetPosition, and only when the clamped position differs from the old
		/// one; it carries the old and new positions.
		/// </summary>
		public new event ScrollEventHandler Scroll;

		public VisualStyle ActiveStyle { get; set; }
		public bool Redraw { get; set; }

		public Rectangle Rect
		{
			get { return Bounds; }
			set { Bounds = value; }
		}

		public int Maximum
		{
			get { return _maximum; }
			set
			{
				// Negative values become 0, and a position beyond the new maximum is pulled back
				// to it, without raising Scroll.
				_maximum = Math.Max(0, value);
				if (_position > _maximum) _position = _maximum;
				Sync();
			}
		}

		public int LargeChange
		{
			get { return _largeChange; }
			// Change sizes are kept at 1 or more, so a step is never zero or negative.
			set { _largeChange = Math.Max(1, value); Sync(); }
		}

		public int SmallChange
		{
			get { return _smallChange; }
			set { _smallChange = Math.Max(1, value); Sync(); }
		}

		public int Position
		{
			get { return _position; }
			set { SetPosition(value, ScrollEventType.ThumbPosition); }
		}

		public void ScrollBy(int delta)
		{
			SetPosition(_position + delta, ScrollEventType.ThumbPosition);
		}

		public void ScrollBy(ScrollDirection direction, ScrollChange change)
		{
			// Step size: LargeChange for Large, three times SmallChange for Wheel, SmallChange
			// otherwise; e.g. SmallChange 5 scrolled by the wheel moves 15 pixels. The event type
			// is SmallIncrement for Down and SmallDecrement otherwise, also for large steps.
			int step = change == ScrollChange.Large ? _largeChange : (change == ScrollChange.Wheel ? 3 * _smallChange : _smallChange);
			SetPosition(_position + (int)direction * step, direction == ScrollDirection.Down ? ScrollEventType.SmallIncrement : ScrollEventType.SmallDecrement);
		}

		private void SetPosition(int value, ScrollEventType type)
		{
			int old = _position;
			// Clamps to 0..Maximum; e.g. with Maximum 200, a value of 250 gives 200 and -10 gives
			// 0.
			_position = Math.Max(0, Math.Min(value, _maximum));
			Sync();
			// Listeners are told only about real moves, so repeated scrolling at either end raises
			// nothing.
			if (old != _position && Scroll != null)
				Scroll(this, new ScrollEventArgs(type, old, _position));
		}

		private void Sync()
		{
			_bar.Minimum = 0;
			_bar.LargeChange = _largeChange;
			_bar.SmallChange = _smallChange;
			// A WinForms scroll bar lets the user reach only Maximum - LargeChange + 1, so the
			// bar's maximum is raised by LargeChange - 1 to make _maximum reachable; e.g. _maximum
			// 100 and LargeChange 20 give bar maximum 119, whose highest reachable value is 100.
			_bar.Maximum = _maximum + _largeChange - 1;
			// The bar's Maximum is set before its Value, and Value is capped by it, because a
			// Value above Maximum makes the WinForms bar throw.
			_bar.Value = Math.Min(_position, _bar.Maximum);
		}
	}

	/// <summary>The vertical scroll bar of a view.</summary>
	public class VerticalScrollbar : Scrollbar
	{
		public VerticalScrollbar() : base(new VScrollBar()) { }
	}

	/// <summary>The horizontal scroll bar of a view.</summary>
	public class HorizontalScrollbar : Scrollbar
	{
		public HorizontalScrollbar() : base(new HScrollBar()) { }
	}

	/// <summary>The tool tip shown for a node.</summary>
	public interface IToolTip
	{
		bool Active { get; set; }
		int AutoPopDelay { get; set; }
		void SetToolTip(Control control, string text);
		void Hide(IWin32Window window);
	}

	/// <summary>Tool tip of the nodes, on a WinForms ToolTip.</summary>
	public sealed class ToolTipImpl : IToolTip, IDisposable
	{
		/// <summary>
		/// Owned by this wrapper and released in Dispose.
		/// </summary>
		private readonly ToolTip _tip = new ToolTip();

		public bool Active { get { return _tip.Active; } set { _tip.Active = value; } }
		public int AutoPopDelay { get { return _tip.AutoPopDelay; } set { _tip.AutoPopDelay = value; } }
		public void SetToolTip(Control control, string text) { _tip.SetToolTip(control, text); }
		public void Hide(IWin32Window window) { _tip.Hide(window); }
		public void Dispose() { _tip.Dispose(); }
	}

	/// <summary>Typing in a view selects the next visible node whose text starts with the typed letters.</summary>
	public sealed class QuickSearch : IDisposable
	{
		private readonly ListViewBase _view;
		private string _typed = string.Empty;
		/// <summary>
		/// Starts at DateTime.MinValue, so the first key press is always far past Timeout and
		/// starts a new search.
		/// </summary>
		private DateTime _last = DateTime.MinValue;

		public QuickSearch(ListViewBase view)
		{
			_view = view;
			Timeout = 1000;
		}

		/// <summary>Milliseconds after which typing starts a new search.</summary>
		public int Timeout { get; set; }

		public bool Handle(KeyPressEventArgs e)
		{
			ListDocBase doc = _view.Document;
			// No document, or a control character such as Backspace or Enter, leaves the key
			// unhandled and the typed text unchanged.
			if (doc == null || char.IsControl(e.KeyChar)) return false;
			DateTime now = DateTime.Now;
			// A key within Timeout milliseconds of the previous one extends the search text,
			// otherwise it starts over; e.g. "a" then "b" 400 ms later searches "ab", but "b"
			// after 1500 ms searches just "b".
			_typed = (now - _last).TotalMilliseconds > Timeout ? e.KeyChar.ToString() : _typed + e.KeyChar;
			_last = now;
			ITreeNode found = null;
			// Always walks the document's visible nodes from the first one and takes the first
			// match, whatever node is selected at the moment.
			for (ITreeNode n = doc.GetFirstVisibleNode(false); n != null; n = doc.GetNextVisibleNode(n, true, false))
			{
				// A node without text counts as empty; the prefix test ignores case under the
				// current culture.
				if ((n.Text ?? string.Empty).StartsWith(_typed, StringComparison.CurrentCultureIgnoreCase))
				{
					found = n;
					break;
				}
			}
			// Without a match the key stays unhandled, but the extended search text is kept for
			// the next key.
			if (found == null) return false;
			// Clears the whole selection first, so the found node becomes the only selected one;
			// it is then made active and scrolled into view, and the key is marked handled.
			doc.GetSelection().Selected = false;
			found.Selected = true;
			found.Active = true;
			doc.EnsureNodeVisible(found.ID);
			e.Handled = true;
			return true;
		}

		public void Dispose()
		{ }
	}

	/// <summary>The check box drawn in a row.</summary>
	public class InnerCheckBox
	{
		/// <summary>Gives the state shown by a check box.</summary>
		public interface ICheckStateProvider
		{
			CheckState GetState();
		}

		/// <summary>
		/// Shared instance with no node and no provider: its Rect is empty and its State is
		/// Unchecked.
		/// </summary>
		public static readonly InnerCheckBox Empty = new InnerCheckBox();

		private readonly ListViewBase.VisibleNode _node;
		private readonly ICheckStateProvider _provider;

		private InnerCheckBox()
		{ }

		internal InnerCheckBox(ListViewBase.VisibleNode node, ICheckStateProvider provider)
		{
			_node = node;
			_provider = provider;
		}

		public int Left { get; set; }
		public bool IsPushed { get; set; }
		/// <summary>
		/// Without a provider the box always reads Unchecked; otherwise the provider is asked on
		/// each read.
		/// </summary>
		public CheckState State { get { return _provider == null ? CheckState.Unchecked : _provider.GetState(); } }

		public Rectangle Rect
		{
			get
			{
				if (_node == null) return Rectangle.Empty;
				Rectangle r = _node.Rect;
				// A 16-pixel-wide column starting at Left and spanning the row's full height, with
				// the top and height taken from the row's rectangle.
				return new Rectangle(Left, r.Top, 16, r.Height);
			}
		}
	}
}
