/*
 * Holds one worksheet's display, freeze-pane, outline, page-break, print, zoom and calculation
 * settings as plain fields behind properties. Any caller can read every property, but only code
 * inside this assembly can change values, through the internal setters or SetZoomFactor. Fields
 * start at fixed defaults set by their initializers and the constructor. Nothing here checks
 * ranges or keeps related values in step. ToString gives a short summary of the visibility and a
 * subset of the display flags.
 */
using System.Text;

using Agora.Common.XLSharp.Read;

namespace Agora.Common.XLSharp {
    public class XLWorksheetSettings {

        /// <summary>
        /// Starting values for _defaultColumnWidth and _defaultRowHeight; they are internal, so
        /// they are visible across the assembly but not to outside callers.
        /// </summary>
        internal const int DEFAULT_COLUMN_WIDTH = 2340;
        internal const int DEFAULT_ROW_HEIGHT = 255;

        /// <summary>
        /// These display flags all start false because C# zeroes bool fields; only their internal
        /// setters change them.
        /// </summary>
        bool _selected, _showGridLines, _displayZeroValues;
        bool _frozenPanes, _frozenNoSplit, _showFormulas;
        bool _showOutlineSymbols, _showSheetHeaders;
        /// <summary>
        /// Starts as Visible, the enum's zero member, until the internal setter changes it.
        /// </summary>
        XLVisibilityFlags   _visibility;

        /// <summary>
        /// These freeze counts are kept apart from _frozenTopRow and _frozenLeftColumn below;
        /// setting one pair does not update the other.
        /// </summary>
        int _frozenRows, _frozenColumns;

        bool    _protected;

        XLWorksheetPrintSettings    _printSettings;
        bool        _horizontalCentre, _verticalCentre;

        int _topRowVisible, _leftColumnVisible;

        int     _scalePageBreakPreview, _scaleNormal;

        /// <summary>
        /// Starts at -1 rather than the zero a field would get by default; ToString prints the raw
        /// number.
        /// </summary>
        int     _defaultGridColour = -1;
        /// <summary>
        /// These are doubles so that ZoomFactor divides in floating point; the 1 over 1 start makes
        /// the factor 1 until SetZoomFactor is called.
        /// </summary>
        double  _zoomNumerator = 1, _zoomDenominator = 1;
        /// <summary>
        /// Seeded from the constants above, so a sheet with no explicit defaults reports 2340 and
        /// 255.
        /// </summary>
        int     _defaultColumnWidth = DEFAULT_COLUMN_WIDTH, _defaultRowHeight = DEFAULT_ROW_HEIGHT;

        bool _defaultHeader;
        /// <summary>
        /// Created once with the object. The properties expose these instances without a setter, so
        /// the references stay the same for the object's whole life.
        /// </summary>
        XLPageBreaks    _horizontalPageBreaks = new XLPageBreaks(), _verticalPageBreaks = new XLPageBreaks();

        bool _isArabic, _isSheetCurrentlyDisplayed;
        bool _wasSavedInPageBreakMode;
        int _frozenTopRow, _frozenLeftColumn;
        /// <summary>
        /// Defaults to LowerRight, the enum's first (zero) member.
        /// </summary>
        XLActiveFrozenPane  _activeFrozenPane;
        bool _showAutoBreaks;
        bool _isDialogSheet;
        bool _applyAutoStylesToAnOutline;
        bool _isRowSumsBelow, _isColumnSumsRight;

        /// <summary>
        /// Defaults to Unsynced, the member with value 0.
        /// </summary>
        XLDefaultRowHeightMode  _defaultRowHeightMode;

        int _rowGutterSize, _columnGutterSize;
        int _maxRowOutline, _maxColumnOutline;

        /// <summary>
        /// Initialized explicitly because the enum's zero value is Manual, not Automatic.
        /// </summary>
        XLCalculationModes  _calculationMode = XLCalculationModes.Automatic;
        int     _calculationIterations;
        bool _isIterationsEnabled;
        double  _maxIterations;
        bool    _recalculateBeforeSave;

        /// <summary>
        /// Initialized explicitly because A1Mode is 0x0001. Without this, the field would hold the
        /// zero value, which is R1C1Mode.
        /// </summary>
        XLReferenceModes    _referenceMode = XLReferenceModes.A1Mode;

        /// <summary>
        /// Empty rather than null, so CodeName returns a string until an internal caller assigns
        /// something else.
        /// </summary>
        string  _codeName = "";

        /// <summary>
        /// Internal, so only code in this assembly creates settings. It builds the print settings
        /// object that PrintSettings returns for the object's whole life.
        /// </summary>
        internal XLWorksheetSettings () {
            _printSettings = new XLWorksheetPrintSettings();
        }

        /// <summary>
        /// The internal setter performs no check, so null or any other string is stored as given
        /// and returned unchanged.
        /// </summary>
        public string CodeName {
            get {
                return _codeName;
            }

            internal set {
                _codeName = value;
            }
        }

        public bool RecalculateBeforeSave {
            get { return _recalculateBeforeSave; }
            internal set { _recalculateBeforeSave = value; }
        }

        /// <summary>
        /// A double kept apart from CalculationIterations; the two are not linked or checked
        /// against each other here.
        /// </summary>
        public double MaxIterations {
            get { return _maxIterations; }
            internal set { _maxIterations = value; }
        }

        public XLReferenceModes ReferenceMode {
            get { return _referenceMode; }
            internal set { _referenceMode = value; }
        }

        /// <summary>
        /// Only a stored flag; nothing in this class reads it to enable or limit
        /// CalculationIterations or MaxIterations.
        /// </summary>
        public bool IsIterationsEnabled {
            get {
                return _isIterationsEnabled;
            }
            internal set {
                _isIterationsEnabled = value;
            }
        }

        public int CalculationIterations {
            get {
                return _calculationIterations;
            }
            internal set {
                _calculationIterations = value;
            }
        }

        /// <summary>
        /// Besides Manual and Automatic, this can hold AutomaticExceptTables, whose value is -1.
        /// </summary>
        public XLCalculationModes CalculationMode {
            get {
                return _calculationMode;
            }
            internal set {
                _calculationMode = value;
            }
        }

        public int RowGutterSize {
            get {
                return _rowGutterSize;
            }
            internal set {
                _rowGutterSize = value;
            }
        }

        public int ColumnGutterSize {
            get {
                return _columnGutterSize;
            }
            internal set {
                _columnGutterSize = value;
            }
        }

        public int MaxRowOutline {
            get {
                return _maxRowOutline;
            }
            internal set {
                _maxRowOutline = value;
            }
        }

        public int MaxColumnOutline {
            get {
                return _maxColumnOutline;
            }
            internal set {
                _maxColumnOutline = value;
            }
        }

        public XLDefaultRowHeightMode DefaultRowHeightMode {
            get {
                return _defaultRowHeightMode;
            }
            internal set {
                _defaultRowHeightMode = value;
            }
        }

        public bool HorizontalCentre {
            get {
                return _horizontalCentre;
            }
            internal set {
                _horizontalCentre = value;
            }
        }

        public bool VerticalCentre {
            get {
                return _verticalCentre;
            }
            internal set {
                _verticalCentre = value;
            }
        }

        /// <summary>
        /// Getter only: callers receive the instance created with the settings and cannot replace
        /// it with another.
        /// </summary>
        public XLPageBreaks HorizontalPageBreaks {
            get {
                return _horizontalPageBreaks;
            }
        }

        public XLPageBreaks VerticalPageBreaks {
            get {
                return _verticalPageBreaks;
            }
        }

        /// <summary>
        /// Never null, because the constructor assigns it and no member replaces it.
        /// </summary>
        public XLWorksheetPrintSettings PrintSettings {
            get {
                return _printSettings;
            }
        }

        /// <summary>
        /// Stores both parts as given, converted to double. There is no range check, so a zero or
        /// negative denominator is accepted; ZoomFactor deals with zero later.
        /// </summary>
        internal void SetZoomFactor(int numerator, int denominator)  {
            _zoomDenominator = denominator;
            _zoomNumerator = numerator;
        }

        /// <summary>
        /// Divides the stored doubles, so numerator 3 and denominator 4 give 0.75 rather than the 0
        /// that integer division would give. A zero denominator returns 1 instead of infinity or
        /// NaN, the same as the 1/1 starting value.
        /// </summary>
        public double ZoomFactor {
            get {
                if (_zoomDenominator == 0)
                    return 1;

                return _zoomNumerator / _zoomDenominator;
            }
        }

        public bool Protected {
            get {
                return _protected;
            }
            internal set {
                _protected = value;
            }
        }

        public XLVisibilityFlags Visibility {
            get {
                return _visibility;
            }
            internal set {
                _visibility = value;
            }
        }

        public bool Selected {
            get {
                return _selected;
            }
            internal set {
                _selected = value;
            }
        }

        public bool ShowGridLines {
            get {
                return _showGridLines;
            }
            internal set {
                _showGridLines = value;
            }
        }

        /// <summary>
        /// Backed by _displayZeroValues; ToString prints the same field under the label Display
        /// Zero Values.
        /// </summary>
        public bool DisplayZeroRows {
            get {
                return _displayZeroValues;
            }
            internal set {
                _displayZeroValues = value;
            }
        }

        public bool FrozenPanes {
            get {
                return _frozenPanes;
            }
            internal set {
                _frozenPanes = value;
            }
        }

        public bool FrozenNoSplit {
            get {
                return _frozenNoSplit;
            }
            internal set {
                _frozenNoSplit = value;
            }
        }

        /// <summary>
        /// Returns -1 until set, as the field initializer gives.
        /// </summary>
        public int DefaultGridColour {
            get {
                return _defaultGridColour;
            }
            internal set {
                _defaultGridColour = value;
            }
        }


        public bool ShowFormulas {
            get {
                return _showFormulas;
            }
            internal set {
                _showFormulas = value;
            }
        }

        public bool ShowOutlineSymbols {
            get {
                return _showOutlineSymbols;
            }
            internal set {
                _showOutlineSymbols = value;
            }
        }

        public bool ShowSheetHeaders {
            get {
                return _showSheetHeaders;
            }
            internal set {
                _showSheetHeaders = value;
            }
        }

        /// <summary>
        /// Independent of FrozenPanes and FrozenTopRow. A count can be nonzero while FrozenPanes is
        /// false, because nothing ties them together.
        /// </summary>
        public int FrozenRows {
            get {
                return _frozenRows;
            }
            internal set {
                _frozenRows = value;
            }
        }

        public int FrozenColumns  {
            get {
                return _frozenColumns;
            }
            internal set {
                _frozenColumns = value;
            }
        }

        /// <summary>
        /// Starts at DEFAULT_COLUMN_WIDTH; the setter takes any int, including zero or a negative
        /// number.
        /// </summary>
        public int DefaultColumnWidth {
            get {
                return _defaultColumnWidth;
            }
            internal set {
                _defaultColumnWidth = value;
            }
        }

        public int DefaultRowHeight {
            get {
                return _defaultRowHeight;
            }
            internal set {
                _defaultRowHeight = value;
            }
        }

        public bool IsArabic {
            get {
                return _isArabic;
            }
            internal set {
                _isArabic = value;
            }
        }

        public bool DefaultHeader {
            get {
                return _defaultHeader;
            }
            internal set {
                _defaultHeader = value;
            }
        }

        public int ScalePageBreakPreview {
            get {
                return _scalePageBreakPreview;
            }
            internal set {
                _scalePageBreakPreview = value;
            }
        }

        public int ScaleNormal {
            get {
                return _scaleNormal;
            }
            internal set {
                _scaleNormal = value;
            }
        }

        public int TopRowVisible {
            get {
                return _topRowVisible;
            }
            internal set {
                _topRowVisible = value;
            }
        }

        public XLActiveFrozenPane ActiveFrozenPane {
            get {
                return _activeFrozenPane;
            }
            internal set {
                _activeFrozenPane = value;
            }
        }

        /// <summary>
        /// Stored apart from FrozenRows and TopRowVisible; none of these setters updates the
        /// others.
        /// </summary>
        public int FrozenTopRow {
            get {
                return _frozenTopRow;
            }
            internal set {
                _frozenTopRow = value;
            }
        }

        public int FrozenLeftColumn {
            get {
                return _frozenLeftColumn;
            }
            internal set {
                _frozenLeftColumn = value;
            }
        }

        public bool WasSavedInPageBreakMode {
            get {
                return _wasSavedInPageBreakMode;
            }
            internal set {
                _wasSavedInPageBreakMode = value;
            }
        }

        public bool IsSheetCurrentlyDisplayed {
            get {
                return _isSheetCurrentlyDisplayed;
            }
            internal set {
                _isSheetCurrentlyDisplayed = value;
            }
        }

        public int LeftColumnVisible {
            get {
                return _leftColumnVisible;
            }
            internal set {
                _leftColumnVisible = value;
            }
        }

        public bool ShowAutoBreaks {
            get {
                return _showAutoBreaks;
            }
            internal set {
                _showAutoBreaks = value;
            }
        }

        public bool IsDialogSheet {
            get {
                return _isDialogSheet;
            }
            internal set {
                _isDialogSheet = value;
            }
        }

        public bool ApplyAutoStylesToAnOutline {
            get {
                return _applyAutoStylesToAnOutline;
            }
            internal set {
                _applyAutoStylesToAnOutline = value;
            }
        }

        public bool IsRowSumsBelow {
            get {
                return _isRowSumsBelow;
            }
            internal set {
                _isRowSumsBelow = value;
            }
        }

        public bool IsColumnSumsRight {
            get {
                return _isColumnSumsRight;
            }
            internal set {
                _isColumnSumsRight = value;
            }
        }

        /// <summary>
        /// Builds a one-line summary: a visibility tag, then comma-separated label:value pairs for
        /// the grid colour and the display, freeze and protection fields. Bools print as True or
        /// False.
        /// </summary>
        public override string ToString () {
            StringBuilder   sb = new StringBuilder();

            // A Visibility value outside the three named members adds no tag, so the text then
            // begins directly with ", Default Grid Colour:".
            switch (_visibility) {
                case XLVisibilityFlags.Visible:
                    sb.Append("Vis ");
                    break;
                case XLVisibilityFlags.Hidden:
                    sb.Append("Hid ");
                    break;
                case XLVisibilityFlags.VeryHidden:
                    sb.Append("VHid ");
                    break;
            }

            // Each item brings its own leading comma. A visible sheet with default values
            // therefore reads "Vis , Default Grid Colour:-1, Display Zero Values:False, ..." and
            // so on.
            sb.Append(", Default Grid Colour:" + _defaultGridColour);
            sb.Append(", Display Zero Values:" + _displayZeroValues);
            sb.Append(", Frozen No Split:" + _frozenNoSplit);
            sb.Append(", Frozen Panes:" + _frozenPanes);
            sb.Append(", Selected:" + _selected);
            sb.Append(", Show Formulas:" + _showFormulas);
            sb.Append(", Show Gridlines:" + _showGridLines);
            sb.Append(", Show Outline Symbols:" + _showOutlineSymbols);
            sb.Append(", Show Sheet Headers:" + _showSheetHeaders);
            sb.Append(", Frozen Rows:" + _frozenRows);
            sb.Append(", Frozen Columns:" + _frozenColumns);
            // This is the last item; the zoom, page break, print, outline and calculation settings
            // do not appear in the summary.
            sb.Append(", Protected :" + _protected);

            return sb.ToString();
        }
    }
}
