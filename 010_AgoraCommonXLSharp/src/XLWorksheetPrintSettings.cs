/*
 * Holds one worksheet's print and page-setup values, publicly readable but set only from inside
 * the assembly. Margins start from the default constants, PrintOverThenDown starts true, the
 * strings start empty, and every other field keeps its type's default until the reader assigns it.
 */
namespace Agora.Common.XLSharp
{
    public class XLWorksheetPrintSettings
    {
        /// <summary>
        /// Left and right margins start at 0.75 and top and bottom at 1.00; header and footer
        /// margins start at 0.50.
        /// </summary>
        private const double DEFAULT_WIDTH_MARGIN = 0.75;
        private const double DEFAULT_HEIGHT_MARGIN = 1.00;
        private const double DEFAULT_HEADER_MARGIN = 0.50;
        private const double DEFAULT_FOOTER_MARGIN = 0.50;

        private bool _printGridlines = false;
        private bool _printHeaders = false;
        private bool _fitToPages = false;
        /// <summary>
        /// No initializer, so this starts at the enum's zero value.
        /// </summary>
        private XLPrintOrienation _orientation;
        /// <summary>
        /// This and the other int settings below start at 0 until set, so 0 for Copies or
        /// ScaleFactor can mean not assigned.
        /// </summary>
        private int _paperSize;
        private double _marginTop = DEFAULT_HEIGHT_MARGIN;
        private double _marginBottom = DEFAULT_HEIGHT_MARGIN;
        private double _marginLeft = DEFAULT_WIDTH_MARGIN;
        private double _marginRight = DEFAULT_WIDTH_MARGIN;
        private double _headerMargin = DEFAULT_HEADER_MARGIN;
        private double _footerMargin = DEFAULT_FOOTER_MARGIN;
        private int _scaleFactor;
        private int _pageStart;
        private int _fitWidth;
        private int _fitHeight;
        private int _horizontalPrintRes;
        private int _verticalPrintRes;
        private int _copies;
        private bool _printBlackAndWhite;
        private bool _printDraft;
        private bool _printNotes;
        private bool _printUsePage;
        /// <summary>
        /// Header and footer start as empty strings, never null, unless a null is assigned.
        /// </summary>
        private string _header = "";
        private string _footer = "";
        /// <summary>
        /// The only flag that starts true; the other bool settings start false.
        /// </summary>
        private bool _printOverThenDown = true;

        /// <summary>
        /// Internal constructor: instances can only be created inside this assembly.
        /// </summary>
        internal XLWorksheetPrintSettings()
        {
        }

        public bool PrintOverThenDown { get { return _printOverThenDown; } internal set { _printOverThenDown = value; } }
        public bool PrintBlackAndWhite { get { return _printBlackAndWhite; } internal set { _printBlackAndWhite = value; } }
        public bool PrintDraft { get { return _printDraft; } internal set { _printDraft = value; } }
        public bool PrintNotes { get { return _printNotes; } internal set { _printNotes = value; } }
        public bool PrintUsePage { get { return _printUsePage; } internal set { _printUsePage = value; } }
        public string Header { get { return _header; } internal set { _header = value; } }
        public string Footer { get { return _footer; } internal set { _footer = value; } }
        public XLPrintOrienation Orientation { get { return _orientation; } internal set { _orientation = value; } }
        public double FooterMargin { get { return _footerMargin; } internal set { _footerMargin = value; } }
        public double HeaderMargin { get { return _headerMargin; } internal set { _headerMargin = value; } }
        public int Copies { get { return _copies; } internal set { _copies = value; } }
        public int VerticalPrintResolution { get { return _verticalPrintRes; } internal set { _verticalPrintRes = value; } }
        public int HorizontalPrintResolution { get { return _horizontalPrintRes; } internal set { _horizontalPrintRes = value; } }
        public int FitHeight { get { return _fitHeight; } internal set { _fitHeight = value; } }
        public int FitWidth { get { return _fitWidth; } internal set { _fitWidth = value; } }
        public int PageStart { get { return _pageStart; } internal set { _pageStart = value; } }
        public int ScaleFactor { get { return _scaleFactor; } internal set { _scaleFactor = value; } }
        public int PaperSize { get { return _paperSize; } internal set { _paperSize = value; } }
        public double MarginLeft { get { return _marginLeft; } internal set { _marginLeft = value; } }
        public double MarginRight { get { return _marginRight; } internal set { _marginRight = value; } }
        public double MarginTop { get { return _marginTop; } internal set { _marginTop = value; } }
        public double MarginBottom { get { return _marginBottom; } internal set { _marginBottom = value; } }
        public bool FitToPages { get { return _fitToPages; } internal set { _fitToPages = value; } }

        public bool PrintHeaders { get { return _printHeaders; } internal set { _printHeaders = value; } }
        public bool PrintGridLines { get { return _printGridlines; } internal set { _printGridlines = value; } }
    }
}
