/*
 * Keeps the 3D rotation, viewpoint, skew and two-light settings of a drawing shape as a flat set
 * of values. Each property simply returns its backing field. Setters and the constructor are
 * internal, so only this assembly creates and fills instances. Nothing is range-checked or
 * recomputed when a value changes. Fields without an initialiser read as zero, false or the enum's
 * zero value until set.
 */
namespace Agora.Common.XLSharp.XLDrawings {
    public class XLShape3DStyleProperties {
        internal XLShape3DStyleProperties() { }
		private double _YRotationAngle;
		private double _XRotationAngle;
		/// <summary>
		/// Of the three axis components only X has a nonzero default (100), so the axis starts with
		/// Y and Z at zero.
		/// </summary>
		private double _RotationAxisX = 100;
		private double _RotationAxisY;
		private double _RotationAxisZ;
		private double _RotationAngle;
		private double _RotationCenterX;
		private double _RotationCenterY;
		private double _RotationCenterZ;
		/// <summary>
		/// No initialiser, so RenderMode reads as the XLRenderModes value numbered zero until it is
		/// set.
		/// </summary>
		private XLRenderModes _RenderMode;
		private bool _IsConstrainRotation = true;
		private bool _IsRotationAutoCenter;
		/// <summary>
		/// Stored as a double though its default is a whole number; this class applies no scaling,
		/// so consumers must read it in whatever units the setter used.
		/// </summary>
		private double _Tolerance = 30000;
		/// <summary>
		/// The X and Y viewpoint defaults have equal size and opposite sign (1250000 and -1250000),
		/// with Z larger at 9000000.
		/// </summary>
		private int _XViewPoint = 1250000;
		private int _YViewPoint = -1250000;
		private int _ZViewPoint = 9000000;
		/// <summary>
		/// OriginX and OriginY mirror each other in the same way: 32768 and -32768.
		/// </summary>
		private int _OriginX = 32768;
		private int _OriginY = -32768;
		/// <summary>
		/// A double with a negative whole-number default; the value is kept exactly as assigned,
		/// with no wrapping or normalising of the angle.
		/// </summary>
		private double _SkewAngle = -8847360;
		private double _SkewAmount = 50;
		private double _AmbientIntensity = 20000;
		/// <summary>
		/// Key and fill lights start as a mirrored pair: key at X 50000 and fill at X -50000, both
		/// with Y at zero. Their Z values differ (50000 for key, 10000 for fill), and both
		/// intensities default to 38000.
		/// </summary>
		private int _KeyX = 50000;
		private int _KeyY;
		private int _KeyZ = 50000;
		private double _KeyIntensity = 38000;
		private int _FillX = -50000;
		private int _FillY;
		private int _FillZ = 10000;
		private double _FillIntensity = 38000;
		/// <summary>
		/// IsParallel, IsKeyHarsh and IsConstrainRotation start true while IsFillHarsh starts
		/// false, so the key and fill lights begin with different harshness.
		/// </summary>
		private bool _IsParallel = true;
		private bool _IsKeyHarsh = true;
		private bool _IsFillHarsh;


		public double YRotationAngle {
			get { return _YRotationAngle; }
			internal set { _YRotationAngle = value; }
		}

		public double XRotationAngle {
			get { return _XRotationAngle; }
			internal set { _XRotationAngle = value; }
		}

		public double RotationAxisX {
			get { return _RotationAxisX; }
			internal set { _RotationAxisX = value; }
		}

		public double RotationAxisY {
			get { return _RotationAxisY; }
			internal set { _RotationAxisY = value; }
		}

		public double RotationAxisZ {
			get { return _RotationAxisZ; }
			internal set { _RotationAxisZ = value; }
		}

		public double RotationAngle {
			get { return _RotationAngle; }
			internal set { _RotationAngle = value; }
		}

		public double RotationCenterX {
			get { return _RotationCenterX; }
			internal set { _RotationCenterX = value; }
		}

		public double RotationCenterY {
			get { return _RotationCenterY; }
			internal set { _RotationCenterY = value; }
		}

		public double RotationCenterZ {
			get { return _RotationCenterZ; }
			internal set { _RotationCenterZ = value; }
		}

		public XLRenderModes RenderMode {
			get { return _RenderMode; }
			internal set { _RenderMode = value; }
		}

		public double Tolerance {
			get { return _Tolerance; }
			internal set { _Tolerance = value; }
		}

		public int XViewPoint {
			get { return _XViewPoint; }
			internal set { _XViewPoint = value; }
		}

		public int YViewPoint {
			get { return _YViewPoint; }
			internal set { _YViewPoint = value; }
		}

		public int ZViewPoint {
			get { return _ZViewPoint; }
			internal set { _ZViewPoint = value; }
		}

		public int OriginX {
			get { return _OriginX; }
			internal set { _OriginX = value; }
		}

		public int OriginY {
			get { return _OriginY; }
			internal set { _OriginY = value; }
		}

		public double SkewAngle {
			get { return _SkewAngle; }
			internal set { _SkewAngle = value; }
		}

		public double SkewAmount {
			get { return _SkewAmount; }
			internal set { _SkewAmount = value; }
		}

		public double AmbientIntensity {
			get { return _AmbientIntensity; }
			internal set { _AmbientIntensity = value; }
		}

		public int KeyX {
			get { return _KeyX; }
			internal set { _KeyX = value; }
		}

		public int KeyY {
			get { return _KeyY; }
			internal set { _KeyY = value; }
		}

		public int KeyZ {
			get { return _KeyZ; }
			internal set { _KeyZ = value; }
		}

		public double KeyIntensity {
			get { return _KeyIntensity; }
			internal set { _KeyIntensity = value; }
		}

		public int FillX {
			get { return _FillX; }
			internal set { _FillX = value; }
		}

		public int FillY {
			get { return _FillY; }
			internal set { _FillY = value; }
		}

		public int FillZ {
			get { return _FillZ; }
			internal set { _FillZ = value; }
		}

		public double FillIntensity {
			get { return _FillIntensity; }
			internal set { _FillIntensity = value; }
		}

		public bool IsConstrainRotation {
			get { return _IsConstrainRotation; }
			internal set { _IsConstrainRotation = value; }
		}

		public bool IsRotationAutoCenter {
			get { return _IsRotationAutoCenter; }
			internal set { _IsRotationAutoCenter = value; }
		}

		public bool IsParallel {
			get { return _IsParallel; }
			internal set { _IsParallel = value; }
		}

		public bool IsKeyHarsh {
			get { return _IsKeyHarsh; }
			internal set { _IsKeyHarsh = value; }
		}

		public bool IsFillHarsh {
			get { return _IsFillHarsh; }
			internal set { _IsFillHarsh = value; }
		}
    }
}
