using Agora.Common.HTML;

namespace Agora.Common.Spread.HTML.Options {
    /// <summary>
    /// Represents options that can be used to control the HTML output of a converted Worksheet.
    /// </summary>
    public class SpreadToHTMLOptions {
        
        /// <summary>
        /// Starts at the default of its type, since neither the constructor nor the initializer
        /// assigns it.
        /// </summary>
        private SpreadToHTMLAutoMergeOptions _mergeOptions;
        /// <summary>
        /// Horizontal alignment is the only field given an explicit starting value, so a new
        /// instance aligns content left unless a caller changes it.
        /// </summary>
        private HTMLHorizontalAlignments _horizontalAlignment = HTMLHorizontalAlignments.Left;
        /// <summary>
        /// Each Show flag and the debug switch starts false, so a default instance includes no row
        /// headers, column headers, gridlines or images.
        /// </summary>
        private bool _showRowHeaders;
        private bool _showColumnHeaders;
        private bool _showGridlines;
        private bool _showImages;
        private bool _debugMode;
        /// <summary>
        /// Left at the enum's zero value; unlike horizontal alignment, no starting value is set
        /// here.
        /// </summary>
        private HTMLVerticalAlignments _verticalAlignment;

        /// <summary>
        /// Initializes a new instance of the <see cref="SpreadToHTMLOptions"/> class.
        /// </summary>
        public SpreadToHTMLOptions() {
            
        }

         /// <summary>
        /// Gets or sets the automatic merge options.
        /// </summary>
        /// <value>The automatic merge options.</value>
        public SpreadToHTMLAutoMergeOptions AutoMergeOptions {
            get { return _mergeOptions; }
            // The setter does no checking, so whatever is assigned, including a default value, is
            // stored as given.
            set { _mergeOptions = value; }
        }


        /// <summary>
        /// Gets or sets the vertical alignment to use when converting the spreadsheet to HTML.
        /// </summary>
        /// <value>The vertical alignment.</value>
        public HTMLVerticalAlignments VerticalAlignment {
            get { return _verticalAlignment; }
            // Enum setters accept any value of the underlying type, including ones that match no
            // named member.
            set { _verticalAlignment = value; }
        }

        /// <summary>
        /// Gets or sets the horizontal alignment to use when converting the spreadsheet to HTML.
        /// </summary>
        /// <value>The horizontal alignment.</value>
        public HTMLHorizontalAlignments HorizontalAlignment {
            get { return _horizontalAlignment; }
            set { _horizontalAlignment = value; }
        }

        /// <summary>
        /// Gets or sets whether to include images when converting the spreadsheet to HTML.
        /// </summary>
        /// <value><c>true</c> if images are to be included; otherwise, <c>false</c>.</value>
        public bool ShowImages {
            get { return _showImages; }
            set { _showImages = value; }
        }


        /// <summary>
        /// Gets or sets a value indicating whether to include row headers when converting the spreadsheet to HTML.
        /// </summary>
        /// <value><c>true</c> if row headers are to be included; otherwise, <c>false</c>.</value>
        public bool ShowRowHeaders {
            get { return _showRowHeaders; }
            set { _showRowHeaders = value; }
        }

        /// <summary>
        /// Gets or sets a value indicating whether to include the column header row when converting the spreadsheet to HTML.
        /// </summary>
        /// <value><c>true</c> if the column header row is to be included; otherwise, <c>false</c>.</value>
        public bool ShowColumnHeaders {
            get { return _showColumnHeaders; }
            set { _showColumnHeaders = value; }
        }

        /// <summary>
        /// Gets or sets a value indicating whether to include the spreadsheet's gridlines when converting the spreadsheet to HTML.
        /// </summary>
        /// <value><c>true</c> if the gridlines are to be included; otherwise, <c>false</c>.</value>
        public bool ShowGridLines {
            get { return _showGridlines; }
            // The property is spelled ShowGridLines while the field is _showGridlines; a rename
            // must update both.
            set { _showGridlines = value;}
        }

        /// <summary>
        /// Gets or sets whether or not to run the converter in 'debug mode' or not.
        /// </summary>
        /// <value><c>true</c> if 'debug mode' is to be enabled; otherwise, <c>false</c>.</value>
        public bool DebugMode {
            get { return _debugMode; }
            set { _debugMode = value; }
        }
    }
}
