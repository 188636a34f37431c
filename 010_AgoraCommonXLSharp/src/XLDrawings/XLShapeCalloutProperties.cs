/*
 * Represents the callout settings of a drawing shape: callout kind, gap, angle, drop and leader
 * length, plus flags that switch parts on. Properties return their fields and can be set only from
 * inside the assembly, which also owns the internal constructor. No setter checks or links values,
 * so each flag is stored apart from the value it sits beside.
 */
namespace Agora.Common.XLSharp.XLDrawings {
    public class XLShapeCalloutProperties {
        internal XLShapeCalloutProperties() { }
		private XLCalloutTypes _Type = XLCalloutTypes.TwoSegment;
		private int _Gap = 76200;
		private XLCalloutAngles _Angle;
		/// <summary>
		/// Drop starts as Specified and SpecifiedDropDistance as 114300. IsDropAuto starts false
		/// and is never derived from Drop.
		/// </summary>
		private XLCalloutDrops _Drop = XLCalloutDrops.Specified;
		private int _SpecifiedDropDistance = 114300;
		/// <summary>
		/// SpecifiedLength starts at zero alongside IsLengthSpecified false; the two are set
		/// independently.
		/// </summary>
		private int _SpecifiedLength;
		private bool _IsCallout;
		private bool _IsHasAccentBar;
		/// <summary>
		/// IsHasTextBorder is the only flag in this class that starts true.
		/// </summary>
		private bool _IsHasTextBorder = true;
		private bool _IsMinusX;
		private bool _IsMinusY;
		private bool _IsDropAuto;
		private bool _IsLengthSpecified;


		public XLCalloutTypes Type {
			get { return _Type; }
			internal set {_Type = value;}
		}

		public int Gap {
			get { return _Gap; }
			internal set {_Gap = value;}
		}

		public XLCalloutAngles Angle {
			get { return _Angle; }
			internal set { _Angle = value;}
		}

		public XLCalloutDrops Drop {
			get { return _Drop; }
			internal set { _Drop = value;}
		}

		public int SpecifiedDropDistance {
			get { return _SpecifiedDropDistance; }
			internal set {_SpecifiedDropDistance = value;}
		}

		public int SpecifiedLength {
			get { return _SpecifiedLength; }
			internal set {_SpecifiedLength = value;}
		}

		public bool IsCallout {
			get { return _IsCallout; }
			internal set {_IsCallout = value;}
		}

		public bool IsHasAccentBar {
			get { return _IsHasAccentBar; }
			internal set {_IsHasAccentBar = value;}
		}

		public bool IsHasTextBorder {
			get { return _IsHasTextBorder; }
			internal set {_IsHasTextBorder = value;}
		}

		public bool IsMinusX {
			get { return _IsMinusX; }
			internal set { _IsMinusX = value;}
		}

		public bool IsMinusY {
			get { return _IsMinusY; }
			internal set {_IsMinusY = value;}
		}

		public bool IsDropAuto {
			get { return _IsDropAuto; }
			internal set {_IsDropAuto = value;}
		}

		public bool IsLengthSpecified {
			get { return _IsLengthSpecified; }
			internal set {_IsLengthSpecified = value;}
		}

    }
}
