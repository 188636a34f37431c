/*
 * Gathers assorted per-shape settings: locking and printing flags, master-shape and regroup
 * numbers, and connector and black-and-white modes. It also holds name, description and hyperlink
 * text, text-wrap distances and layout flags. Every property except IsAutoFill has an internal
 * setter, and the constructor is internal. Outside code can therefore read all values but change
 * only IsAutoFill. Nothing is validated, and unset fields read as zero, false, null or the enum's
 * zero value.
 */
namespace Agora.Common.XLSharp.XLDrawings {
    public class XLShapeMiscProperties {
        internal XLShapeMiscProperties() { }
		private bool _isLocked;
		private bool _isPrintable;
		/// <summary>
		/// MasterShape and RegroupID are plain ints starting at zero; no lookup of, or link to,
		/// another shape happens here.
		/// </summary>
		private int _MasterShape;
		private XLConnectorStyles _ConnectorStyle = XLConnectorStyles.None;
		/// <summary>
		/// The three black-and-white modes are separate fields that all start as Automatic, and
		/// setting one leaves the others unchanged.
		/// </summary>
		private XLBlackAndWhiteModes _BWMode = XLBlackAndWhiteModes.Automatic;
		private XLBlackAndWhiteModes _BWModePureBW = XLBlackAndWhiteModes.Automatic;
		private XLBlackAndWhiteModes _BWModeBW = XLBlackAndWhiteModes.Automatic;
		
		private bool _isAutoFill;
		private bool _isAutoLine;
		private bool _IsOleIcon;
		private bool _IsPreferRelativeResize;
		private bool _IsLockShapeType;
		private bool _IsDeleteAttachedObject;
		private bool _IsBackground;
		/// <summary>
		/// ShapeName, Description and Hyperlink start null, so callers must check for null before
		/// using them as text.
		/// </summary>
		private string _ShapeName;
		private string _Description;
		private string _hyperlink;
		/// <summary>
		/// Wrap distances start at 114300 on the left and right and at zero on top and bottom, so
		/// the four sides differ by default.
		/// </summary>
		private int _WrapDistanceLeft = 114300;
		private int _WrapDistanceTop;
		private int _WrapDistanceRight = 114300;
		private int _WrapDistanceBottom;
		private int _RegroupID;
		private bool _IsEditedWrap;
		private bool _IsBehindDocument;
		private bool _IsOnDoubleClickNotify;
		private bool _IsButton;
		private bool _IsOneD;
		private bool _IsHidden;
		/// <summary>
		/// IsPrint starts true while IsPrintable starts false. The two are independent fields, and
		/// neither setter updates the other.
		/// </summary>
		private bool _IsPrint = true;


		public bool IsLocked {
			get { return _isLocked; }
			internal set { _isLocked = value; }
		}

		public bool IsPrintable {
			get { return _isPrintable; }
			internal set { _isPrintable = value; }
		}

		public bool IsAutoFill {
			get { return _isAutoFill; }
			// This is the only public setter in the class, so code outside the assembly can change
			// IsAutoFill while IsAutoLine stays internal.
			set { _isAutoFill = value;}
		}

		public bool IsAutoLine {
			get { return _isAutoLine; }
			internal set { _isAutoLine = value; }
		}

		public int MasterShape {
			get { return _MasterShape; }
			internal set { _MasterShape = value; }
		}

		public XLConnectorStyles ConnectorStyle {
			get { return _ConnectorStyle; }
			internal set { _ConnectorStyle = value; }
		}

		public XLBlackAndWhiteModes BWMode {
			get { return _BWMode; }
			internal set { _BWMode = value; }
		}

		public XLBlackAndWhiteModes BWModePureBW {
			get { return _BWModePureBW; }
			internal set { _BWModePureBW = value; }
		}

		public XLBlackAndWhiteModes BWModeBW {
			get { return _BWModeBW; }
			internal set { _BWModeBW = value; }
		}

		public bool IsOleIcon {
			get { return _IsOleIcon; }
			internal set { _IsOleIcon = value; }
		}

		public bool IsPreferRelativeResize {
			get { return _IsPreferRelativeResize; }
			internal set { _IsPreferRelativeResize = value; }
		}

		public bool IsLockShapeType {
			get { return _IsLockShapeType; }
			internal set { _IsLockShapeType = value; }
		}

		public bool IsDeleteAttachedObject {
			get { return _IsDeleteAttachedObject; }
			internal set { _IsDeleteAttachedObject = value; }
		}

		public bool IsBackground {
			get { return _IsBackground; }
			internal set { _IsBackground = value; }
		}

		public string ShapeName {
			get { return _ShapeName; }
			internal set { _ShapeName = value; }
		}

		public string Description {
			get { return _Description; }
			internal set { _Description = value; }
		}

		public string Hyperlink {
			get { return _hyperlink; }
			internal set { _hyperlink = value; }
		}

		public int WrapDistanceLeft {
			get { return _WrapDistanceLeft; }
            internal set { _WrapDistanceLeft = value; }
		}

		public int WrapDistanceTop {
			get { return _WrapDistanceTop; }
            internal set { _WrapDistanceTop = value; }
		}

		public int WrapDistanceRight {
			get { return _WrapDistanceRight; }
			internal set { _WrapDistanceRight = value; }
		}

		public int WrapDistanceBottom {
			get { return _WrapDistanceBottom; }
			internal set { _WrapDistanceBottom = value; }
		}

		public int RegroupID {
			get { return _RegroupID; }
			internal set { _RegroupID = value; }
		}

		public bool IsEditedWrap {
			get { return _IsEditedWrap; }
			internal set { _IsEditedWrap = value; }
		}

		public bool IsBehindDocument {
			get { return _IsBehindDocument; }
			internal set { _IsBehindDocument = value; }
		}

		public bool IsOnDoubleClickNotify {
			get { return _IsOnDoubleClickNotify; }
			internal set { _IsOnDoubleClickNotify = value; }
		}

		public bool IsButton {
			get { return _IsButton; }
			internal set { _IsButton = value; }
		}

		public bool IsOneD {
			get { return _IsOneD; }
			internal set { _IsOneD = value; }
		}

		public bool IsHidden {
			get { return _IsHidden; }
			internal set { _IsHidden = value; }
		}

		public bool IsPrint {
			get { return _IsPrint; }
			internal set { _IsPrint = value; }
		}
    }
}
