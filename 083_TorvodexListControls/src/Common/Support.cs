// Support types of the list controls: update disabler, errors shown in rows, error blinking, segments.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Torvodex.ListControls
{
	/// <summary>An error attached to a node or shown by an empty document.</summary>
	public class ErrorDescription
	{
		public ErrorDescription(int columnID, string text, Icon icon)
		{
			ColumnID = columnID;
			Text = text;
			Icon = icon;
		}

		public int ColumnID { get; private set; }
		public string Text { get; set; }
		public Icon Icon { get; set; }
	}

	/// <summary>Orders nodes by their visible position.</summary>
	public class VisibleOrderComparer : IComparer<ITreeNode>
	{
		public int Compare(ITreeNode x, ITreeNode y)
		{
			List<int> px = Path(x), py = Path(y);
			for (int i = 0; i < Math.Min(px.Count, py.Count); ++i)
				if (px[i] != py[i]) return px[i].CompareTo(py[i]);
			return px.Count.CompareTo(py.Count);
		}

		private static List<int> Path(INode node)
		{
			List<int> path = new List<int>();
			for (INode n = node; n != null && n.Parent != null; n = n.Parent) path.Insert(0, n.Index);
			return path;
		}
	}

	/// <summary>Kinds of scroll steps.</summary>
	public enum ScrollChange { Small, Large, Wheel }

	/// <summary>Global drawing switches of the list controls.</summary>
	internal static class LVGlobals
	{
		public static bool GrayStyle;
	}

	/// <summary>The browse button drawn at the right of a cell.</summary>
	internal static class SubButton
	{
		public static int CalculateWidth(Rectangle cell)
		{
			return Math.Min(cell.Height, 18);
		}
	}

	/// <summary>Default look of the views.</summary>
	public static class ListViewDefaults
	{
		public static readonly SolidBrush CaptionBrush = new SolidBrush(SystemColors.ActiveCaption);
		public static readonly SolidBrush CaptionFontBrush = new SolidBrush(SystemColors.ActiveCaptionText);
		public static readonly Font CaptionFont = SystemFonts.CaptionFont ?? Control.DefaultFont;
		public static readonly Size ListViewSize = new Size(150, 150);
	}

	/// <summary>Enum helpers used by the views.</summary>
	internal static class EnumExtensions
	{
		public static bool IsAnyOf(this Enum value, Enum[] values)
		{
			return values.Any(v => v.Equals(value));
		}

		public static bool HasAnyFlag(this Enum value, Enum[] flags)
		{
			return flags.Any(f => value.HasFlag(f) && Convert.ToInt64(f) != 0) || flags.Any(f => f.Equals(value));
		}
	}
}

namespace Torvodex.ListControls.Common
{
	/// <summary>Turns the document's updates off for a block and back on at its end.</summary>
	public sealed class DocumentUpdateDisabler : IDisposable
	{
		private readonly IListBaseDocument _document;
		private readonly bool _old;

		public DocumentUpdateDisabler(IListBaseDocument document)
		{
			_document = document;
			_old = document.Update;
			document.Update = false;
		}

		public void Dispose()
		{
			_document.Update = _old;
		}
	}

	/// <summary>An interval [Beginning, Beginning + Length).</summary>
	public struct Segment
	{
		public Segment(int beginning, int length)
			: this()
		{
			Beginning = beginning;
			Length = length;
		}

		public int Beginning { get; private set; }
		public int Length { get; private set; }
		public int End { get { return Beginning + Length; } }

		public bool Contains(int value)
		{
			return value >= Beginning && value < End;
		}
	}

	/// <summary>An empty sequence.</summary>
	public sealed class EmptyEnumerable<T> : IEnumerable<T>
	{
		public IEnumerator<T> GetEnumerator() { return Enumerable.Empty<T>().GetEnumerator(); }
		IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
	}

	/// <summary>An error icon with its message, drawn in a row or over an empty view.</summary>
	public class Error : IDisposable
	{
		private readonly Control _owner;
		private readonly Icon _icon;
		private readonly ToolTip _tip = new ToolTip();
		private bool _tipShown;

		public Error(Control owner, object node, object column, string text, Icon icon)
		{
			_owner = owner;
			Text = text;
			_icon = icon ?? SystemIcons.Error;
		}

		public string Text { get; set; }
		public Point Location { get; set; }
		public Size ImageSize { get { return new Size(16, 16); } }
		public Rectangle Bounds { get { return new Rectangle(Location, ImageSize); } }

		public void OnPaint(Graphics g)
		{
			g.DrawIcon(_icon, Bounds);
			if (!string.IsNullOrEmpty(Text))
				TextRenderer.DrawText(g, Text, _owner.Font, new Point(Location.X + ImageSize.Width + 3, Location.Y), SystemColors.GrayText);
		}

		public void OnMouseMove(Point pt)
		{
			bool over = Bounds.Contains(pt);
			if (over && !_tipShown) _tip.Show(Text, _owner, pt.X + 10, pt.Y + 10);
			else if (!over && _tipShown) _tip.Hide(_owner);
			_tipShown = over;
		}

		public void Hide()
		{
			if (_tipShown) _tip.Hide(_owner);
			_tipShown = false;
		}

		public void Dispose()
		{
			_tip.Dispose();
		}
	}

	/// <summary>The errors of one node, by column id (0 = the node text).</summary>
	public class Errors : IDisposable
	{
		private readonly Dictionary<int, Error> _errors = new Dictionary<int, Error>();

		public Errors(Control view, ITreeNode node, IEnumerable<ErrorDescription> descriptions)
		{
			foreach (ErrorDescription d in descriptions)
				_errors[d.ColumnID] = new Error(view, node, null, d.Text, d.Icon);
		}

		public bool TryGet(int columnID, out Error error)
		{
			return _errors.TryGetValue(columnID, out error);
		}

		public void Dispose()
		{
			foreach (Error e in _errors.Values) e.Dispose();
			_errors.Clear();
		}
	}

	/// <summary>Makes the error icons of a view blink by redrawing it periodically.</summary>
	public class BlinkTimer : IDisposable
	{
		private readonly Timer _timer = new Timer { Interval = 500 };

		public BlinkTimer(Control view)
		{
			_timer.Tick += (s, e) => { Visible = !Visible; view.Invalidate(); };
		}

		public bool Visible { get; private set; }
		public void Start() { _timer.Start(); }
		public void Stop() { _timer.Stop(); Visible = true; }
		public void Dispose() { _timer.Dispose(); }
	}
}
