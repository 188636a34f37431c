using System;
using System.Drawing;
using Agora.Common.XLSharp.Read.Records.Worksheet.Cells.FormulaCells;
using Agora.Common.XLSharp.Read.Records.Worksheet.Cells;

namespace Agora.Common.XLSharp
{
    /// <summary>
    /// An object respresenting a cell in the workbook
    /// </summary>
    public class XLCell
    {
        /// <summary>
        /// A new cell holds an empty string rather than null, and it stays blank until Value is
        /// assigned.
        /// </summary>
        private object _value = "";
        private bool _isBlank = true;
        private int _row;
        private int _column;
        private XLHorizontalAlignments _horizontalAlignment;
        /// <summary>
        /// Bottom is the only alignment given an explicit default. Horizontal alignment takes the
        /// enum's zero value.
        /// </summary>
        private XLVerticalAlignments _verticalAlignment = XLVerticalAlignments.Bottom;
        private bool _wrapText;
        private bool _isLocked;
        private int _indentation;
        private XLOrientation _orientation;
        private bool _IsHidden;
        private bool _shrinkToFit;
        private XLPattern _pattern; 
        private string _formatString = "";
        /// <summary>
        /// These defaults apply only until BuildCell copies in the style colours.
        /// </summary>
        private Color _backgroundColour = Color.White;
        private Color _foregroundColour = Color.Black;
        /// <summary>
        /// Every cell starts with its own Font instance. BuildCell replaces it with the font from
        /// the style table.
        /// </summary>
        private Font _font = new Font("Arial", 10, FontStyle.Regular);
        private bool _isSpaned = false;
        private bool _isAnchor = false;
        private int _spanedRows = 0;
        private int _spanedColumns = 0;
        /// <summary>
        /// The four borders are created once and never replaced. BuildCell changes their style and
        /// colour in place, which is why the border properties have no setters.
        /// </summary>
        private XLBorder _borderLeft = new XLBorder(XLBorderLineStyles.None);
        private XLBorder _borderRight = new XLBorder(XLBorderLineStyles.None);
        private XLBorder _borderTop = new XLBorder(XLBorderLineStyles.None);
        private XLBorder _borderBottom = new XLBorder(XLBorderLineStyles.None);
        private string _formula = "";
        /// <summary>
        /// This field is never assigned in the code shown, so ToString always reports zero.
        /// </summary>
        private int _xfIndex = 0;
        private bool _hasDataValidation = false;
        private int _dataValidationIndex = 0;
        private bool _hasLink = false;
        /// <summary>
        /// This stays null unless SetLinkURL is called.
        /// </summary>
        private string _linkURL;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="row">Row value of the cell</param>
        /// <param name="column">Column value of cell</param>
        internal XLCell(int row, int column)
        {
            _row = row;
            _column = column;
        }

        /// <summary>
        /// Setting a URL also marks the cell as linked. Nothing clears the flag afterwards.
        /// </summary>
        internal void SetLinkURL(string url)
        {
            _hasLink = true;
            _linkURL = url;
        }

        /// <summary>
        /// Indicates if this cell link to an external URL (hyperlink).
        /// </summary>
        public bool HasLink
        {
            get { return _hasLink; }
        }

        /// <summary>
        /// If the HasLink propery is set to true, the LinkURL indicates the URL of the hyperlink.
        /// </summary>
        public string LinkURL
        {
            get { return _linkURL; }
        }

        /// <summary>
        /// If the cell have a data validation rule asigned, the DataValidationIndex property 
        /// provides the index of the rule, this index is related to the workbook DataValidations collection.
        /// </summary>
        public int DataValidationIndex
        {
            get { return _dataValidationIndex; }
            internal set { _dataValidationIndex = value; }
        }

        /// <summary>
        /// The font for this cell
        /// </summary>
        public Font Font
        {
            get { return _font; }
            internal set { _font = value; }
        }

        /// <summary>
        /// Indicates if this cell has any data validation rule asigned
        /// </summary>
        public bool HasDataValidation
        {
            get { return _hasDataValidation; }
            internal set { _hasDataValidation = value; }
        }

        /// <summary>
        /// Returns the formula of the cell if the value cell was based on calculation
        /// </summary>
        public string Formula
        {
            get { return _formula; }
            internal set { _formula = value; }
        }

        /// <summary>
        /// If the cell was merged this property indicates the spaning of columns between this column and it's next sibling
        /// </summary>
        public int SpanedColumns
        {
            get { return _spanedColumns; }
            internal set { _spanedColumns = value; }
        }

        /// <summary>
        /// If the cell was merged this property indicates the spaning of rows between this row and it's next sibling
        /// </summary>
        public int SpanedRows
        {
            get { return _spanedRows; }
            internal set { _spanedRows = value; }
        }

        /// <summary>
        /// Indicated if the cell is merged with another
        /// </summary>
        public bool IsSpaned
        {
            get { return _isSpaned; }
            internal set { _isSpaned = value; }
        }

        /// <summary>
        /// If the cell was merged this property indicates if it is the main cell of the group
        /// </summary>
        public bool IsAnchor
        {
            get { return _isAnchor; }
            internal set { _isAnchor = value; }
        }

        /// <summary>
        /// The number format for this cell
        /// </summary>
        public string FormatString
        {
            get { return _formatString; }
            internal set { _formatString = value; }
        }

        /// <summary>
        /// Returns the top border for this cell.
        /// </summary>
        public XLBorder BorderTop
        {
            get { return _borderTop; }
        }
        /// <summary>
        /// Returns the bottom border for this cell.
        /// </summary>
        public XLBorder BorderBottom
        {
            get { return _borderBottom; }
        }

        /// <summary>
        /// Returns the left border for this cell.
        /// </summary>
        public XLBorder BorderLeft
        {
            get { return _borderLeft; }
        }

        /// <summary>
        /// Returns the right border for this cell.
        /// </summary>
        public XLBorder BorderRight
        {
            get { return _borderRight; }
        }

        public XLPattern Pattern
        {
            get { return _pattern; }
            internal set { _pattern = value; }
        }

        /// <summary>
        /// Indiates if the formula is hidden
        /// </summary>
        public bool IsHidden
        {
            get { return _IsHidden; }
            internal set { _IsHidden = value; }
        }

        /// <summary>
        /// Indicates if the cell shrinks to fit
        /// </summary>
        public bool ShrinkToFit
        {
            get { return _shrinkToFit; }
            internal set { _shrinkToFit = value; }
        }

        /// <summary>
        /// Indentation size for this cell
        /// </summary>
        public int Indentation
        {
            get { return _indentation; }
            internal set { _indentation = value; }
        }

        /// <summary>
        /// Orientation for this cell
        /// </summary>
        public XLOrientation Orientation
        {
            get { return _orientation; }
            internal set { _orientation = value; }
        }
        
        /// <summary>
        /// Indicats of cell is locked
        /// </summary>
        public bool IsLocked
        {
            get { return _isLocked; }
            internal set { _isLocked = value; }
        }

        /// <summary>
        /// Indicats how the text is going to wrap
        /// </summary>
        public bool WrapText
        {
            get { return _wrapText; }
            internal set { _wrapText = value; }
        }

        /// <summary>
        /// The horizontal alignment of this cell
        /// </summary>
        public XLHorizontalAlignments HorizontalAlignment
        {
            get { return _horizontalAlignment; }
            internal set { _horizontalAlignment = value; }
        }

        /// <summary>
        /// The vertical alignment of this cell
        /// </summary>
        public XLVerticalAlignments VerticalAlignment
        {
            get { return _verticalAlignment; }
            internal set { _verticalAlignment = value; }
        }

        /// <summary>
        /// Row value for this cell, the counting of rows starts with 0
        /// </summary>
        public int Row
        {
            get { return _row; }
        }

        /// <summary>
        /// Column value for this cell, the counting for column starts with 0
        /// </summary>
        public int Column
        {
            get { return _column; }
        }
        
        /// <summary>
        /// Value for this cell
        /// </summary>
        public object Value
        {
            get { return _value; }
            // Any assignment, even null or an empty string, marks the cell as not blank.
            internal set
            {
                _value = value;
                _isBlank = false;
            }
        }

        /// <summary>
        /// Indicated if the cell is blank or if it has any value
        /// </summary>
        public bool IsBlank
        {
            get { return _isBlank; }
        }

        /// <summary>
        /// The font color for this cell
        /// </summary>
        public Color ForegroundColor
        {
            get { return _foregroundColour; }
            internal set { _foregroundColour = value; }
        }

        /// <summary>
        /// The back ground color for this cell
        /// </summary>
        public Color BackgroundColor
        {
            get { return _backgroundColour; }
            internal set { _backgroundColour = value; }
        }

        /// <summary>
        /// The text has the form 'value', then the merge details, XF, format string and formula.
        /// Data validation is added only when present.
        /// </summary>
        public override string ToString()
        {
            string text = "";

            if (_isBlank)
            {
                text = "'Blank'";
            }
            else
            {
                // This throws if a null value was assigned, because the blank flag is already
                // false at that point.
                text = "'" + _value.ToString() + "'";
            }

            if (_isSpaned)
            {
                if (_isAnchor)
                {
                    text += ", Anchor - ";
                }
                else
                {
                    text += ", Spaned - ";
                }

                // For example, an anchor spanning 2 rows and 3 columns shows as ", Anchor - 2:3".
                text = text + _spanedRows + ":" + _spanedColumns;

            } else if (_spanedColumns > 0)
            {
                text = text + ", Grouped Column Count = " + _spanedColumns;
            }

            text = text + ", XF = " + _xfIndex;
            text = text + ", Format String = " + _formatString;
            text = text + ", Formula = " + _formula;

            if (_hasDataValidation)
            {
                text = text + ", Data Validation Index = " + _dataValidationIndex;
            }

            return text;
        }

    }
}
