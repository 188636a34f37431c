/*
 * Wraps an AbstractNodeStyle and forwards every read-only drawing property to it, so holders keep
 * one NodeStyle object while the style behind it can be replaced.
 */
using System.Drawing;
using System.Windows.Forms;

namespace Torvodex.ListControls.NodeStyles
{
	internal class NodeStyle : INodeStyle
	{
		private AbstractNodeStyle			_style;

		public								NodeStyle(AbstractNodeStyle style)
											{
												_style = style;
											}

		public bool							IsValid
		{
			get { return _style.IsValid; }
		}

		public Brush						Background
		{
			get { return _style.Background;	}
		}
		
		public Font							Font
		{
			get { return _style.Font; }
		}
		
		public SolidBrush					TextBrush
		{
			get { return _style.TextBrush;	}
		}

		public SolidBrush					TextBrushSelected
		{
			get { return _style.TextBrushSelected; }
		}
		
		public SolidBrush					TextBrushDisabled
		{
			get { return _style.TextBrushDisabled; }
		}

		public HorizontalAlignment			TextHorizontalAlignment
		{
			get { return _style.TextHorizontalAlignment; }
		}

		/// <summary>
		/// Compares by reference: passing the current object keeps it and returns false, so true
		/// means the wrapped style actually changed.
		/// </summary>
		public bool							SetStyle(AbstractNodeStyle newStyle)
		{
			if ( _style == newStyle ) return false;
			_style = newStyle;
			return true;
		}
	}
}
