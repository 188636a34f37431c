/*
 * Models the shadow settings of a drawing shape: type, shadow and highlight colours, opacity, two
 * offsets, scale and perspective terms, a weight, an origin and two flags. Properties return their
 * fields and have internal setters, and the constructor is internal. Only this assembly builds and
 * fills instances, and nothing is checked or derived. Unset fields read as zero, false or the
 * enum's zero value.
 */
using System;
using System.Drawing;

namespace Agora.Common.XLSharp.XLDrawings {
    public class XLShapeShadowProperties {
        internal XLShapeShadowProperties() { }
		private XLShadowTypes _type;
		private Color _colour = Color.FromArgb(0x808080);
		private Color _highlightColour = Color.FromArgb(0xcbcbcb);
		/// <summary>
		/// Color.Empty has IsEmpty true and does not equal a zero-valued ARGB colour, so check
		/// IsEmpty to see whether this colour was set.
		/// </summary>
		private Color _bwViewMods = Color.Empty;
		private double _opacity = 65536;
		/// <summary>
		/// The primary offset starts at 25400 on both axes, while the second offset starts at zero.
		/// </summary>
		private int _offsetX = 25400;
		private int _offsetY = 25400;
		private int _secondOffsetX;
		private int _secondOffsetY;
		/// <summary>
		/// As in XLShapePerspectiveProperties, ScaleXToX and ScaleYToY start at 65536 and the cross
		/// terms at zero. Here, though, the perspective terms are doubles rather than ints.
		/// </summary>
		private double _scaleYToX;
		private double _scaleXToY;
		private double _scaleXToX = 65536;
		private double _scaleYToY = 65536;
		private double _perspectiveX;
		private double _perspectiveY;
		/// <summary>
		/// Weight starts at 256 as in the perspective class, but the origin here starts at zero on
		/// both axes.
		/// </summary>
		private int _weight = 256;
		private int _originX;
		private int _originY;

		/// <summary>
		/// Both flags start false, so a new instance reports no shadow until IsShadow is set.
		/// </summary>
		private bool _isShadow;
		private bool _isShadowObsured;


		public XLShadowTypes Type {
			get { return _type; }
			internal set { _type = value; }
		}

		public Color Colour {
			get { return _colour; }
			internal set { _colour = value; }
		}

		public Color HighlightColour {
			get { return _highlightColour; }
			internal set { _highlightColour = value; }
		}

		public Color BwViewMods {
			get { return _bwViewMods; }
			internal set { _bwViewMods = value; }
		}

		public double Opacity {
			get { return _opacity; }
			internal set { _opacity = value; }
		}

		public int OffsetX {
			get { return _offsetX; }
			internal set { _offsetX = value; }
		}

		public int OffsetY {
			get { return _offsetY; }
			internal set { _offsetY = value; }
		}

		public int SecondOffsetX {
			get { return _secondOffsetX; }
			internal set { _secondOffsetX = value; }
		}

		public int SecondOffsetY {
			get { return _secondOffsetY; }
			internal set { _secondOffsetY = value; }
		}

		public double ScaleXToX {
			get { return _scaleXToX; }
			internal set { _scaleXToX = value; }
		}

		public double ScaleYToX {
			get { return _scaleYToX; }
			internal set { _scaleYToX = value; }
		}

		public double ScaleXToY {
			get { return _scaleXToY; }
			internal set { _scaleXToY = value; }
		}

		public double ScaleYToY {
			get { return _scaleYToY; }
			internal set { _scaleYToY = value; }
		}

		public double PerspectiveX {
			get { return _perspectiveX; }
			internal set { _perspectiveX = value; }
		}

		public double PerspectiveY {
			get { return _perspectiveY; }
			internal set { _perspectiveY = value; }
		}

		public int Weight {
			get { return _weight; }
			internal set { _weight = value; }
		}

		public int OriginX {
			get { return _originX; }
			internal set { _originX = value; }
		}

		public int OriginY {
			get { return _originY; }
			internal set { _originY = value; }
		}

		public bool IsShadow {
			get { return _isShadow; }
			internal set { _isShadow = value; }
		}

		public bool IsShadowObsured {
			get { return _isShadowObsured; }
			internal set { _isShadowObsured = value; }
		}
    }
}
