/*
 * Keeps the perspective transform of a drawing shape: a type, an offset, four scale terms, two
 * perspective terms, a weight, an origin and an on/off flag. Properties return their fields and
 * are set only inside this assembly, which also owns the internal constructor. Values are stored
 * without checks, and nothing here applies the transform.
 */
namespace Agora.Common.XLSharp.XLDrawings {
    public class XLShapePerspectiveProperties {
        internal XLShapePerspectiveProperties() { }
		private XLPerspectiveTypes _type = XLPerspectiveTypes.Shape;
		private int _offsetX;
		private int _offsetY;
		/// <summary>
		/// The two same-axis scales, ScaleXToX and ScaleYToY, start at 65536, while the two cross
		/// terms start at zero.
		/// </summary>
		private double _scaleXToX = 65536;
		private double _scaleYToX;
		private double _scaleXToY;
		private double _scaleYToY = 65536;
		private int _perspectiveX;
		private int _perspectiveY;
		/// <summary>
		/// Weight starts at 256, the origin starts at 32768 on both axes, and IsPerspective starts
		/// false.
		/// </summary>
		private int _weight = 256;
		private int _originX = 32768;
		private int _originY = 32768;
		
		private bool _isPerspective;

		public XLPerspectiveTypes Type {
			get { return _type; }
			internal set { _type = value; }
		}

		public int OffsetX {
			get { return _offsetX; }
			internal set { _offsetX = value; }
		}

		public int OffsetY {
			get { return _offsetY; }
			internal set { _offsetY = value; }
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

		public int PerspectiveX {
			get { return _perspectiveX; }
			internal set { _perspectiveX = value; }
		}

		public int PerspectiveY {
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

		public bool IsPerspective {
			get { return _isPerspective; }
			internal set { _isPerspective = value; }
		}
    }
}
