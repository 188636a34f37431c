/*
 * Carries the fill settings of a drawing shape: fill kind, foreground and background colours with
 * their opacities, and a picture reference. It also holds gradient shading values, a fill
 * rectangle, origins and hit-test flags. Each property only returns its field and has an internal
 * setter, and the constructor is internal. Values therefore arrive from code inside this assembly
 * and are stored as given, without checks. Fields with no initialiser read as zero, false, null or
 * the enum's zero value.
 */
using System;
using System.Drawing;
using System.Collections.Generic;

namespace Agora.Common.XLSharp.XLDrawings {
    public class XLShapeFillProperties {
        internal XLShapeFillProperties() { }
		private XLFillTypes _fillType;
		/// <summary>
		/// Both colours start as Color.White and both opacities as 65536, so foreground and
		/// background begin identical.
		/// </summary>
		private Color _fillColour = Color.White;
		private double _opacity = 65536;
		private Color _fillBackgroundColour = Color.White;
		private double _backgroundOpacity = 65536;
		/// <summary>
		/// Unlike the white defaults this is Color.Empty, whose IsEmpty is true; check IsEmpty to
		/// tell an unset view colour from a set one.
		/// </summary>
		private Color _BWViewColour = Color.Empty;
		private int _blipID;
		/// <summary>
		/// Starts null, and BlipID starts at zero, until a picture reference is assigned.
		/// </summary>
		private string _blipName;
		private XLBlipFlags _blipFlags;
		private int _width;
		private int _height;
		private XLShadeTypes _shadeType = XLShadeTypes.Default;

		/// <summary>
		/// Angle, Focus and the four To* values are doubles with no initialiser, so each starts at
		/// 0.0.
		/// </summary>
		private double _angle;

		private double _focus;

		private double _toLeft;

		private double _toRight;

		private double _toTop;

		private double _toBottom;

		/// <summary>
		/// The four Rect* edges start at zero even though IsUseRect defaults to true, so a new
		/// instance reports IsUseRect true with every edge at zero.
		/// </summary>
		private int _rectTop;

		private int _rectRight;

		private int _rectLeft;

		private int _rectBottom;

		private XLMeasurementTypes _measurementType;

		private int _shadePreset;

		/// <summary>
		/// No initialiser, so ShadeColours is null until set, and callers must check for null
		/// before enumerating it. The setter keeps the list reference it is given, so later changes
		/// to that list show through the property.
		/// </summary>
		private List<Color> _shadeColours;

		private int _originX;

		private int _originY;

		private int _ShapeOriginX;

		private int _ShapeoriginY;

		/// <summary>
		/// All five flags from here on start true; no flag in this class starts false.
		/// </summary>
		private bool _isFilled = true;

		private bool _isHitTestFill = true;

		private bool _isShape = true;

		private bool _useRect = true;

		private bool _noFillHitTest = true;


		/// <summary>
		/// The public name Type is backed by _fillType. Several other properties here also read
		/// fields with a different name: Colour reads _fillColour, BackgroundColour reads
		/// _fillBackgroundColour and IsUseRect reads _useRect.
		/// </summary>
		public XLFillTypes Type {
			get { return _fillType; }
			internal set { _fillType = value; }
		}

		public Color Colour {
			get { return _fillColour; }
			internal set { _fillColour = value; }
		}

		public double Opacity {
			get { return _opacity; }
			internal set { _opacity = value; }
		}

		public Color BackgroundColour {
			get { return _fillBackgroundColour; }
			internal set { _fillBackgroundColour = value; }
		}

		public double BackgroundOpacity {
			get { return _backgroundOpacity; }
			internal set { _backgroundOpacity = value; }
		}

		public Color BWViewColour {
			get { return _BWViewColour; }
			internal set { _BWViewColour = value; }
		}

		public int BlipID {
			get { return _blipID; }
			internal set { _blipID = value; }
		}

		public string BlipName {
			get { return _blipName; }
			internal set { _blipName = value; }
		}

		public XLBlipFlags BlipFlags {
			get { return _blipFlags; }
			internal set { _blipFlags = value; }
		}

		public int Width {
			get { return _width; }
			internal set { _width = value; }
		}

		public int Height {
			get { return _height; }
			internal set { _height = value; }
		}

		public double Angle {
			get { return _angle; }
			internal set { _angle = value; }
		}

		public double Focus {
			get { return _focus; }
			internal set { _focus = value; }
		}

		public double ToLeft {
			get { return _toLeft; }
			internal set { _toLeft = value; }
		}

		public double ToRight {
			get { return _toRight; }
			internal set { _toRight = value; }
		}

		public double ToTop {
			get { return _toTop; }
			internal set { _toTop = value; }
		}

		public double ToBottom {
			get { return _toBottom; }
			internal set { _toBottom = value; }
		}

		public int RectTop {
			get { return _rectTop; }
			internal set { _rectTop = value; }
		}

		public int RectRight {
			get { return _rectRight; }
			internal set { _rectRight = value; }
		}

		public int RectLeft {
			get { return _rectLeft; }
			internal set { _rectLeft = value; }
		}

		public int RectBottom {
			get { return _rectBottom; }
			internal set { _rectBottom = value; }
		}

		public XLMeasurementTypes MeasurementType {
			get { return _measurementType; }
			internal set { _measurementType = value; }
		}

		public int ShadePreset {
			get { return _shadePreset; }
			internal set { _shadePreset = value; }
		}

		public List<Color> ShadeColours {
			get { return _shadeColours; }
			internal set { _shadeColours = value; }
		}

		public int OriginX {
			get { return _originX; }
			internal set { _originX = value; }
		}

		public int OriginY {
			get { return _originY; }
			internal set { _originY = value; }
		}

		public int ShapeOriginX {
			get { return _ShapeOriginX; }
			internal set { _ShapeOriginX = value; }
		}

		public int ShapeOriginY {
			get { return _ShapeoriginY; }
			internal set { _ShapeoriginY = value; }
		}

		public XLShadeTypes ShadeType {
			get { return _shadeType; }
			internal set { _shadeType = value; }
		}

		public bool IsFilled {
			get { return _isFilled; }
			internal set { _isFilled = value; }
		}

		public bool IsHitTestFill {
			get { return _isHitTestFill; }
			internal set { _isHitTestFill = value; }
		}

		public bool IsShape {
			get { return _isShape; }
			internal set { _isShape = value; }
		}

		public bool IsUseRect {
			get { return _useRect; }
			internal set { _useRect = value; }
		}

		public bool IsNoFillHitTest {
			get { return _noFillHitTest; }
			internal set { _noFillHitTest = value; }
		}

    }
}
