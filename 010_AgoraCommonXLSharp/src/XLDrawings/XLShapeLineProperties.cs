/*
 * Stores the outline settings of a drawing shape: colour and opacity, and a picture fill for the
 * line with its size and units. It also holds width, miter limit, style and dashing, arrowheads at
 * both ends, join and cap, and a few flags. Properties return their fields, while setters and the
 * constructor are internal. Only code in this assembly builds and changes instances, and no value
 * is validated. Unset fields read as zero, false, null or the enum's zero value.
 */
using System.Drawing;

namespace Agora.Common.XLSharp.XLDrawings {
    public class XLShapeLineProperties {
        internal XLShapeLineProperties() { }
		/// <summary>
		/// The line starts Color.Black at opacity 65536 with a Color.White background. The
		/// black-and-white colour starts as Color.Empty, so test BWViewMods with IsEmpty to see
		/// whether it was set.
		/// </summary>
		private Color _colour = Color.Black;
		private double _opacity = 65536;
		private Color _backgroundColour = Color.White;
		private Color _bwViewMods = Color.Empty;
		private XLLineTypes _type;
		/// <summary>
		/// These three fields back properties with a Fill prefix (FillBlipID, FillBlipName,
		/// FillBlipFlags). The name starts null and the ID starts at zero until set.
		/// </summary>
		private int _blipID;
		private string _blipName;
		private XLBlipFlags _blipFlags;
		private int _fillWidth;
		private int _fillHeight;
		private XLMeasurementTypes _fillMeasureType;
		/// <summary>
		/// Width is an int. MiterLimit below is a double whose default, 524288, is eight times the
		/// 65536 opacity default, and neither value is scaled here.
		/// </summary>
		private int _width = 9525;
		private double _miterLimit = 524288;
		/// <summary>
		/// Style, dashing and both arrowheads have no initialiser, so each reads as its enum's zero
		/// value.
		/// </summary>
		private XLLineStyle _style;
		private XLLineDashing _dashing;
		private XLLineEnd _startArrowHead;
		private XLLineEnd _endArrowHead;
		/// <summary>
		/// Both ends share the same default size, Medium width and Medium length, so the two ends
		/// match until one is set.
		/// </summary>
		private XLLineEndWidth _startArrowWidth = XLLineEndWidth.Medium;
		private XLLineEndLength _startArrowLength = XLLineEndLength.Medium;
		private XLLineEndWidth _endArrowWidth = XLLineEndWidth.Medium;
		private XLLineEndLength _endArrowLength = XLLineEndLength.Medium;
		private XLLineJoin _joinStyle = XLLineJoin.Round;
		private XLLineCap _endCapStyle = XLLineCap.Flat;
		/// <summary>
		/// IsArrowHeadsOK and IsNoLineDrawDash start false; the other three flags start true.
		/// </summary>
		private bool _isArrowHeadsOK;
		private bool _isLine = true;
		private bool _isHitTestLine = true;
		private bool _isFillShape = true;
		private bool _isNoLineDrawDash;


		public Color Colour {
			get { return _colour; }
			internal set { _colour = value; }
		}

		public double Opacity {
			get { return _opacity; }
			internal set { _opacity = value; }
		}

		public Color BackgroundColour {
			get { return _backgroundColour; }
			internal set { _backgroundColour = value; }
		}

		public Color BWViewMods {
			get { return _bwViewMods; }
			internal set { _bwViewMods = value; }
		}

		public XLLineTypes Type {
			get { return _type; }
			internal set { _type = value; }
		}

		public int FillBlipID {
			get { return _blipID; }
			internal set { _blipID = value; }
		}

		public string FillBlipName {
			get { return _blipName; }
			internal set { _blipName = value; }
		}

		public XLBlipFlags FillBlipFlags {
			get { return _blipFlags; }
			internal set { _blipFlags = value; }
		}

		public int FillWidth {
			get { return _fillWidth; }
			internal set { _fillWidth = value; }
		}

		public int FillHeight {
			get { return _fillHeight; }
			internal set { _fillHeight = value; }
		}

		public XLMeasurementTypes FillMeasureType {
			get { return _fillMeasureType; }
			internal set { _fillMeasureType = value; }
		}

		public int Width {
			get { return _width; }
			internal set { _width = value; }
		}

		public double MiterLimit {
			get { return _miterLimit; }
			internal set { _miterLimit = value; }
		}

		public XLLineStyle Style {
			get { return _style; }
			internal set { _style = value; }
		}

		public XLLineDashing Dashing {
			get { return _dashing; }
			internal set { _dashing = value; }
		}

		public XLLineEnd StartArrowHead {
			get { return _startArrowHead; }
			internal set { _startArrowHead = value; }
		}

		public XLLineEnd EndArrowHead {
			get { return _endArrowHead; }
			internal set { _endArrowHead = value; }
		}

		public XLLineEndWidth StartArrowWidth {
			get { return _startArrowWidth; }
			internal set { _startArrowWidth = value; }
		}

		public XLLineEndLength StartArrowLength {
			get { return _startArrowLength; }
			internal set { _startArrowLength = value; }
		}

		public XLLineEndWidth EndArrowWidth {
			get { return _endArrowWidth; }
			internal set { _endArrowWidth = value; }
		}

		public XLLineEndLength EndArrowLength {
			get { return _endArrowLength; }
			internal set { _endArrowLength = value; }
		}

		public XLLineJoin JoinStyle {
			get { return _joinStyle; }
			internal set { _joinStyle = value; }
		}

		public XLLineCap EndCapStyle {
			get { return _endCapStyle; }
			internal set { _endCapStyle = value; }
		}

		public bool IsArrowHeadsOK {
			get { return _isArrowHeadsOK; }
			internal set { _isArrowHeadsOK = value; }
		}

		public bool IsLine {
			get { return _isLine; }
			internal set { _isLine = value; }
		}

		public bool IsHitTestLine {
			get { return _isHitTestLine; }
			internal set { _isHitTestLine = value; }
		}

		public bool IsFillShape {
			get { return _isFillShape; }
			internal set { _isFillShape = value; }
		}

		public bool IsNoLineDrawDash {
			get { return _isNoLineDrawDash; }
			internal set { _isNoLineDrawDash = value; }
		}
    }
}
