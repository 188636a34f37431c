/*
 * Plain data holders describing one chart axis. XLChartAxisFormat groups the axis type, a font
 * index, four line formats, a tick format, an area format and the option blocks that follow.
 * XLChartAxisOptions holds integer limits and units, a cross date and an IsAuto flag for each.
 * XLChartAxisCategory holds crossing, label and tick frequencies and three flags. XLChartAxisValue
 * holds doubles for limits, increments and crossing, with matching flags. Constructors and setters
 * are internal, so only the assembly creates and fills these objects.
 */
using System;

namespace Agora.Common.XLSharp.XLCharting.Formats
{
    public class XLChartAxisFormat
    {
        /// <summary>
        /// Holds the enum's default value until a setter assigns it.
        /// </summary>
        private XLChartAxisTypes _type;
        /// <summary>
        /// The four line formats are separate objects told apart only by which property holds them,
        /// and each is null until assigned.
        /// </summary>
        private XLChartLineFormat _majorGridlineFormat;
        private XLChartLineFormat _minorGridlineFormat;
        private XLChartLineFormat _axisLineFormat;
        private XLChartLineFormat _wallFloorLineFormat;

        /// <summary>
        /// Stays -1 until assigned, a value that no valid non-negative font index can equal.
        /// </summary>
        private int _fontIndex = -1;

        /// <summary>
        /// Each of these stays null if never set, unlike XLChartFrameFormat, which creates its
        /// formats up front; readers must check before use.
        /// </summary>
        private XLChartTickFormat _tickFormat;
        private XLChartAxisOptions _axisOptions;
        private XLChartAxisCategory _categoryFormat;
        private XLChartAxisValue _valueFormat;
        private XLChartAreaFormat _areaFormat;

        /// <summary>
        /// Internal, so code outside the assembly can read axis formats but not create them.
        /// </summary>
        internal XLChartAxisFormat() 
        {
        }

        public int FontIndex
        {
            get { return _fontIndex; }
            internal set { _fontIndex = value; }
        }
        public XLChartAreaFormat AreaFormat
        {
            get { return _areaFormat; }
            internal set { _areaFormat = value; }
        }

        public XLChartAxisValue ValueFormat
        {
            get { return _valueFormat; }
            internal set { _valueFormat = value; }
        }

        public XLChartAxisCategory CategoryFormat
        {
            get { return _categoryFormat; }
            internal set { _categoryFormat = value; }
        }
        public XLChartAxisOptions AxisOptions
        {
            get { return _axisOptions; }
            internal set { _axisOptions = value; }
        }
        public XLChartTickFormat TickFormat
        {
            get { return _tickFormat; }
            internal set { _tickFormat = value; }
        }

        public XLChartLineFormat MinorGridlineFormat
        {
            get { return _minorGridlineFormat; }
            internal set { _minorGridlineFormat = value; }
        }

        public XLChartLineFormat MajorGridlineFormat
        {
            get { return _majorGridlineFormat; }
            internal set { _majorGridlineFormat = value; }
        }
        public XLChartLineFormat AxisLineFormat
        {
            get { return _axisLineFormat; }
            internal set { _axisLineFormat = value; }
        }
        public XLChartLineFormat WallFloorLineFormat
        {
            get { return _wallFloorLineFormat; }
            internal set { _wallFloorLineFormat = value; }
        }
        public XLChartAxisTypes Type
        {
            get { return _type; }
            internal set { _type = value; }
        }
    }
    /// <summary>
    /// Values and flags are stored as given. Nothing here checks that a minimum is below its
    /// maximum or ties a value to its IsAuto flag.
    /// </summary>
    public class XLChartAxisOptions
    {
        /// <summary>
        /// Every integer field starts at 0 until a setter runs.
        /// </summary>
        private int _categoryMax;
        private int _categoryMin;
        private int _majorCategory;
        private int _majorUnit;
        private int _minorCategory;
        private int _minorUnit;
        private int _baseUnit;
        /// <summary>
        /// Starts as default(DateTime), so a date that was never set cannot be told apart from that
        /// minimum value.
        /// </summary>
        private DateTime _crossDate;
        /// <summary>
        /// Every flag starts false, so a fresh object reports no automatic settings.
        /// </summary>
        private bool _isAutoMin;
        private bool _isAutoMax;
        private bool _isAutoMajor;
        private bool _isAutoMinor;
        private bool _isDateAxis;
        private bool _isAutoBase;
        private bool _isAutoCross;
        private bool _isAutoDate;

        /// <summary>
        /// Internal constructor; all fields keep their defaults until the setters are called.
        /// </summary>
        internal XLChartAxisOptions()
        {
        }
        public int CategoryMax
        {
            get { return _categoryMax; }
            internal set { _categoryMax = value; }
        }
        public int CategoryMin
        {
            get { return _categoryMin; }
            internal set { _categoryMin = value; }
        }
        public int MajorCategory
        {
            get { return _majorCategory; }
            internal set { _majorCategory = value; }
        }
        public int MajorUnit
        {
            get { return _majorUnit; }
            internal set { _majorUnit = value; }
        }
        public int MinorCategory
        {
            get { return _minorCategory; }
            internal set { _minorCategory = value; }
        }
        public int MinorUnit
        {
            get { return _minorUnit; }
            internal set { _minorUnit = value; }
        }
        public int BaseUnit
        {
            get { return _baseUnit; }
            internal set { _baseUnit = value; }
        }
        /// <summary>
        /// Returns the stored DateTime unchanged; no conversion happens here.
        /// </summary>
        public DateTime CrossDate
        {
            get { return _crossDate; }
            internal set { _crossDate = value; }
        }
        public bool IsAutoMin
        {
            get { return _isAutoMin; }
            internal set { _isAutoMin = value; }
        }
        public bool IsAutoMax
        {
            get { return _isAutoMax; }
            internal set { _isAutoMax = value; }
        }
        public bool IsAutoMajor
        {
            get { return _isAutoMajor; }
            internal set { _isAutoMajor = value; }
        }
        public bool IsAutoMinor
        {
            get { return _isAutoMinor; }
            internal set { _isAutoMinor = value; }
        }
        public bool IsDateAxis
        {
            get { return _isDateAxis; }
            internal set { _isDateAxis = value; }
        }
        public bool IsAutoBase
        {
            get { return _isAutoBase; }
            internal set { _isAutoBase = value; }
        }
        public bool IsAutoCross
        {
            get { return _isAutoCross; }
            internal set { _isAutoCross = value; }
        }
        public bool IsAutoDate
        {
            get { return _isAutoDate; }
            internal set { _isAutoDate = value; }
        }

    }
    /// <summary>
    /// Holds a crossing point, label and tick frequencies and three flags, each stored without
    /// range checks.
    /// </summary>
    public class XLChartAxisCategory
    {
        /// <summary>
        /// Starts at 0; a frequency of 0 is kept as is and is not replaced by any default here.
        /// </summary>
        private int _categoryCross;
        private int _labelFrequency;
        private int _tickFrequency;
        private bool _isBetween;
        private bool _isMaxCross;
        private bool _isReverse;

        /// <summary>
        /// Internal, so instances are created only within the assembly.
        /// </summary>
        internal XLChartAxisCategory()
        {
        }

        public int CategoryCross
        {
            get { return _categoryCross; }
            internal set { _categoryCross = value; }
        }
        public int LabelFrequency
        {
            get { return _labelFrequency; }
            internal set { _labelFrequency = value; }
        }
        public int TickFrequency
        {
            get { return _tickFrequency; }
            internal set { _tickFrequency = value; }
        }
        public bool IsBetween
        {
            get { return _isBetween; }
            internal set { _isBetween = value; }
        }
        public bool IsMaxCross
        {
            get { return _isMaxCross; }
            internal set { _isMaxCross = value; }
        }
        public bool IsReverse
        {
            get { return _isReverse; }
            internal set { _isReverse = value; }
        }
    }
    /// <summary>
    /// Unlike XLChartAxisOptions, the limits, increments and crossing point here are doubles, so
    /// fractional values keep their precision.
    /// </summary>
    public class XLChartAxisValue
    {
        /// <summary>
        /// Every number starts at 0.0 until assigned.
        /// </summary>
        private double _max;
        private double _min;
        private double _majorInc;
        private double _minorInc;
        private double _cross;

        /// <summary>
        /// The flags are independent of the numbers above, so setting one does not change the
        /// other.
        /// </summary>
        private bool _isAutoCross;
        private bool _isAutoMajor;
        private bool _isAutoMax;
        private bool _isAutoMin;
        private bool _isAutoMinor;
        private bool _isLogScale;
        private bool _isMaxCross;
        private bool _isReverse;

        /// <summary>
        /// Internal constructor; the numbers start at 0.0 and the flags start false.
        /// </summary>
        internal XLChartAxisValue()
        {
        }
        public double Max
        {
            get { return _max; }
            internal set { _max = value; }
        }
        public double Min
        {
            get { return _min; }
            internal set { _min = value; }
        }
        public double MajorInc
        {
            get { return _majorInc; }
            internal set { _majorInc = value; }
        }
        public double MinorInc
        {
            get { return _minorInc; }
            internal set { _minorInc = value; }
        }
        public double Cross
        {
            get { return _cross; }
            internal set { _cross = value; }
        }
        public bool IsAutoCross
        {
            get { return _isAutoCross; }
            internal set { _isAutoCross = value; }
        }
        public bool IsAutoMajor
        {
            get { return _isAutoMajor; }
            internal set { _isAutoMajor = value; }
        }
        public bool IsAutoMax
        {
            get { return _isAutoMax; }
            internal set { _isAutoMax = value; }
        }
        public bool IsAutoMin
        {
            get { return _isAutoMin; }
            internal set { _isAutoMin = value; }
        }
        public bool IsAutoMinor
        {
            get { return _isAutoMinor; }
            internal set { _isAutoMinor = value; }
        }
        public bool IsLogScale
        {
            get { return _isLogScale; }
            internal set { _isLogScale = value; }
        }
        public bool IsMaxCross
        {
            get { return _isMaxCross; }
            internal set { _isMaxCross = value; }
        }
        public bool IsReverse
        {
            get { return _isReverse; }
            internal set { _isReverse = value; }
        }
    }
}
