/*
 * Turns one cell's AthenaStyle into class names and inline style text for the table cell and its
 * inner div. Only what differs from the workbook's first style is written out, unless
 * IgnoreIsDefault asks for everything. The main constructor works through background, bottom and
 * right borders, horizontal alignment, indentation, vertical alignment, and font and wrap, in that
 * order. Each step appends space-separated class tokens and semicolon-terminated declarations to
 * separate builders, and the properties expose these along with the chosen colours, alignment and
 * merge data. Static helpers decide right-alignment of numbers and whether a second inner div is
 * needed, and two append methods let callers add classes or second-div styles afterwards.
 */
using System;
using System.Text;
using Agora.Gateway;
using Agora.Athena.Formatting;
using Agora.Athena.Datasources;

namespace Agora.Athena.Render.Web
{
    public class AthenaWebRenderStylesheetCell
    {
        #region Variables and Properties
        /// <summary>
        /// Space-separated class tokens for the cell element itself.
        /// </summary>
        private StringBuilder _CellClassName = new StringBuilder();
        /// <summary>
        /// Inline declarations for the cell element, each ending in ";".
        /// </summary>
        private StringBuilder _CellStyleStr = new StringBuilder();
        /// <summary>
        /// Class tokens for the cell's inner div, such as alignment and b, i, u, s.
        /// </summary>
        private StringBuilder _CellDivClassName = new StringBuilder();
        /// <summary>
        /// Inline declarations for the inner div: padding, colour, font family, size and
        /// white-space.
        /// </summary>
        private StringBuilder _CellDivStyleStr = new StringBuilder();
        /// <summary>
        /// Filled only through CellDivStyleStr2Append; the constructors leave it empty.
        /// </summary>
        private StringBuilder _CellDivStyleStr2 = new StringBuilder();
        private String _CellDivStyleStr2ClassName = "";

        /// <summary>
        /// These defaults remain when the background matches the default or the font block does not
        /// run.
        /// </summary>
        private String _BackgroundColor = "White";
        private String _ForeColor = "Black";
        private AthenaAlignments _HorizontalAlignment = AthenaAlignments.Auto;

        /// <summary>
        /// Stays false unless the main constructor computes it with IgnoreIsDefault false.
        /// </summary>
        private bool _NeedsSecondDiv;

        private int _Indentation;
        private bool _IsMerged;
        private int _MergedRows;
        private int _MergedCols;
        private bool _IsColorOverride;

        #endregion
        #region Constructors
        public AthenaWebRenderStylesheetCell() : base()
        {
            // This parameterless constructor starts with tokens already set, while the style-based
            // constructors start from an empty class list.
            _CellClassName.Append("dc df");
        }
        public AthenaWebRenderStylesheetCell(AthenaStyle CellStyle)
        {
            // Copies only the merge settings; the main constructor chains here before working out
            // everything else.
            _MergedRows = CellStyle.MergedRows;
            _MergedCols = CellStyle.MergedColumns;
            _IsMerged = CellStyle.IsMerged;
        }
        public AthenaWebRenderStylesheetCell(AthenaWebRenderHelper RenderHelper, AthenaStyle CellStyle, bool IgnoreIsDefault, int RowIndex, int ColIndex): this(CellStyle)
        {
            // Styles[0] is the baseline that every comparison below is made against.
            AthenaStyle _DefaultStyle = RenderHelper.CurrentWB.FormatManager.Styles[0];

            // Colours are compared here as HTML colour strings, but _BGColorMatchesDefault below
            // compares the colour values directly.
            if (!RenderHelper.HTMLer.ColorToHTML(CellStyle.BackgroundColor).Equals(RenderHelper.HTMLer.ColorToHTML(_DefaultStyle.BackgroundColor)))
            {
                _BackgroundColor = RenderHelper.HTMLer.ColorToHTML(CellStyle.BackgroundColor);
                _CellStyleStr.Append("background-color:");
                _CellStyleStr.Append(_BackgroundColor);
                _CellStyleStr.Append(";");
            }
            // Used by both border blocks below. Those blocks are skipped on the page's last row
            // (PageRangeRow2) and last column (PageRangeCol2) except in single-page mode.
            bool _BGColorMatchesDefault = CellStyle.BackgroundColor.Equals(_DefaultStyle.BackgroundColor);
            //Output Borders
            if (RenderHelper.CurrentWB.AthenaOptions.IsSinglePageMode || RowIndex != RenderHelper.Page.PageRangeRow2)
            {
                //If this style starts a set of merged rows, we don't want the normal border, we want the interior border
                if (CellStyle.MergedRows > 1)
                {
                    // A thin solid border in the cell's own background colour blends the edge into
                    // the fill instead of drawing a grid line.
                    _CellStyleStr.Append("border-bottom:");
                    _CellStyleStr.Append(RenderHelper.Typer.AthenaBorderToHTML(new AthenaBorder(AthenaBorderStyles.Solid, AthenaBorderWidths.Thin, CellStyle.BackgroundColor)));
                    _CellStyleStr.Append(";");
                }
                else if (IgnoreIsDefault || !CellStyle.BorderBottom.Equals(_DefaultStyle.BorderBottom)
                    && CellStyle.BorderBottom.Style != AthenaBorderStyles.None)
                {
                    // && binds tighter than ||, so IgnoreIsDefault alone writes the real bottom
                    // border, even one of style None. Otherwise the border must differ from the
                    // default and must not be None.
                    _CellStyleStr.Append("border-bottom:");
                    _CellStyleStr.Append(RenderHelper.Typer.AthenaBorderToHTML(CellStyle.BorderBottom));
                    _CellStyleStr.Append(";");
                    
                }
                else if (_BGColorMatchesDefault)
                {
                    if (_CellClassName.Length > 0) _CellClassName.Append(" ");
                    // With a default background and no special border, the class token db is used
                    // instead of inline CSS.
                    _CellClassName.Append("db");

                }
                else if (!_BGColorMatchesDefault)
                {
                    // Reached for any non-default background: a thin border in that colour is
                    // drawn so the bottom edge matches the fill.
                    _CellStyleStr.Append("border-bottom:");
                    _CellStyleStr.Append(RenderHelper.Typer.AthenaBorderToHTML(new AthenaBorder(AthenaBorderStyles.Solid, AthenaBorderWidths.Thin, CellStyle.BackgroundColor)));
                    _CellStyleStr.Append(";");
                }
            }
            if (RenderHelper.CurrentWB.AthenaOptions.IsSinglePageMode || ColIndex != RenderHelper.Page.PageRangeCol2)
            {
                //If this style starts a set of merged cols, we don't want the normal border, we want the interior border
                if (CellStyle.MergedColumns > 1)
                {
                    _CellStyleStr.Append("border-right:");
                    _CellStyleStr.Append(RenderHelper.Typer.AthenaBorderToHTML(new AthenaBorder(AthenaBorderStyles.Solid, AthenaBorderWidths.Thin, CellStyle.BackgroundColor)));
                    _CellStyleStr.Append(";");
                }
                else if (IgnoreIsDefault || !CellStyle.BorderRight.Equals(_DefaultStyle.BorderRight)
                    && CellStyle.BorderRight.Style != AthenaBorderStyles.None)
                {
                    _CellStyleStr.Append("border-right:");
                    _CellStyleStr.Append(RenderHelper.Typer.AthenaBorderToHTML(CellStyle.BorderRight));
                    _CellStyleStr.Append(";");
                }
                else if (_BGColorMatchesDefault)
                {
                    if (_CellClassName.Length > 0) _CellClassName.Append(" ");
                    // Same choice for the right edge, using the token dr.
                    _CellClassName.Append("dr");

                }
                else if (!_BGColorMatchesDefault)
                {
                    _CellStyleStr.Append("border-right:");
                    _CellStyleStr.Append(RenderHelper.Typer.AthenaBorderToHTML(new AthenaBorder(AthenaBorderStyles.Solid, AthenaBorderWidths.Thin, CellStyle.BackgroundColor)));
                    _CellStyleStr.Append(";");
                }
            }
            // When both edges fell back to tokens they sit side by side, so "db dr" becomes "dc";
            // a lone db or dr stays as it is.
            _CellClassName = _CellClassName.Replace("db dr", "dc");
             //Horizontal Alignment
            //Check for a number first because it may change the _HorizontalAlignment
            _HorizontalAlignment = CheckHorizontalAlignment(RenderHelper.CurrentWS, CellStyle.HorizontalAlignment, RowIndex, ColIndex);
            // CheckHorizontalAlignment has already turned Auto into Far for numeric cells, so a
            // number whose style says Auto can differ from an Auto default and get a right-align
            // class.
            if (!_HorizontalAlignment.Equals(_DefaultStyle.HorizontalAlignment))
            {
                //For center alignments, we need to set the HorizontalAlignment on the outer most div. 
                if (_HorizontalAlignment == AthenaAlignments.Center && CellStyle.VerticalAlignment != AthenaAlignments.Near && CellStyle.VerticalAlignment != AthenaAlignments.Auto)
                {
                    if (_CellDivClassName.Length > 0) _CellDivClassName.Append(" ");
                    // Center combined with a vertical alignment other than Near or Auto puts the
                    // class on the div; the same condition makes CheckNeedsSecondDiv return true.
                    _CellDivClassName.Append(RenderHelper.Typer.AthenaHorizontalAlignmentToClassName(_HorizontalAlignment, CellStyle.Wrap));
                }
                else
                {
                    if (_CellClassName.Length > 0) _CellClassName.Append(" ");
                    _CellClassName.Append(RenderHelper.Typer.AthenaHorizontalAlignmentToClassName(_HorizontalAlignment, CellStyle.Wrap));
                }
            }
            //Inset/Indentation
            //Inset doesn't apply if the alignment is centered
            if (!CellStyle.Indentation.Equals(_DefaultStyle.Indentation)
                    && !_HorizontalAlignment.Equals(AthenaAlignments.Center))
            {
                // _Indentation records only a non-default indent that is not centered; the padding
                // below is decided separately.
                _Indentation = CellStyle.Indentation;
            }
            if (CellStyle.Indentation > 0)
            {
                if (IgnoreIsDefault || !CellStyle.Indentation.Equals(_DefaultStyle.Indentation))
                {
                    switch (_HorizontalAlignment)
                    {
                        case AthenaAlignments.Near:
                        case AthenaAlignments.Auto:
                            // Example: indentation 10 with Near or Auto gives
                            // "padding-left:12px;", and with Far gives "padding-right:12px;";
                            // Center and other alignments get no padding.
                            _CellDivStyleStr.Append("padding-left:");
                            //Add two for inside cell padding
                            _CellDivStyleStr.Append((2 + CellStyle.Indentation));
                            _CellDivStyleStr.Append("px;");
                            break;
                        case AthenaAlignments.Far:
                            _CellDivStyleStr.Append("padding-right:");
                            _CellDivStyleStr.Append((2 + CellStyle.Indentation));
                            _CellDivStyleStr.Append("px;");
                            break;
                    }
                }
            }

            //Vertical Alignment
            if (!CellStyle.VerticalAlignment.Equals(_DefaultStyle.VerticalAlignment))
            {
                if (_CellClassName.Length > 0) _CellClassName.Append(" ");
                // The vertical class also depends on the wrap setting and on whether the
                // horizontal alignment is Center.
                _CellClassName.Append(RenderHelper.Typer.AthenaVerticalAlignmentToClassName(CellStyle.VerticalAlignment, CellStyle.Wrap, _HorizontalAlignment == AthenaAlignments.Center));
            }

            //Font
            if (IgnoreIsDefault || CellStyle.FontIndex > 0 || !CellStyle.Wrap.Equals(_DefaultStyle.Wrap))
            {
                // FontIndex picks from the workbook's font list; font 0 reaches this block only
                // through IgnoreIsDefault or a non-default wrap.
                AthenaFont _Font = RenderHelper.CurrentWB.FormatManager.Fonts[CellStyle.FontIndex];
                // Negative indices, or a cell not defined on the sheet, skip the cell lookup, so
                // the font colour is used.
                if (RowIndex >= 0 && ColIndex >= 0 && RenderHelper.CurrentWS.IsCellDefined(RowIndex, ColIndex) 
                    && RenderHelper.CurrentWS.GetCellAt(RowIndex, ColIndex).IsOverrideColor)
                {
                    _ForeColor = RenderHelper.HTMLer.ColorToHTML(RenderHelper.CurrentWS.GetCellAt(RowIndex, ColIndex).OverrideColor);
                    // Exposed through IsColorOveride so callers can see the colour came from the
                    // cell rather than from its font.
                    _IsColorOverride = true;
                }
                else
                {
                    _ForeColor = RenderHelper.HTMLer.ColorToHTML(_Font.Color); 
                }

                    // Colour and font family are written whenever this block runs, even when they
                    // match the default.
                    _CellDivStyleStr.Append("color:");
                    _CellDivStyleStr.Append(_ForeColor);
                    _CellDivStyleStr.Append(";");
                _CellDivStyleStr.Append("font-family:");
                _CellDivStyleStr.Append(_Font.FontName);
                _CellDivStyleStr.Append(";");

                //BOLD/ITALIC/UNDERLINE
                if (_Font.IsBold)
                {
                    if (_CellDivClassName.Length > 0) _CellDivClassName.Append(" ");
                    _CellDivClassName.Append("b");
                }
                if (_Font.IsItalic)
                {
                    if (_CellDivClassName.Length > 0) _CellDivClassName.Append(" ");
                    _CellDivClassName.Append("i");
                }
                //UNDERLINE and STRIKETHROUGH

                if (_Font.IsStrikeThrough || _Font.IsUnderlined)
                {
                    // Underline and strikethrough share one token, so both together give "us"; a
                    // bold, underlined, struck font yields "b us".
                    if (_CellDivClassName.Length > 0) _CellDivClassName.Append(" ");
                    if (_Font.IsUnderlined) _CellDivClassName.Append("u");
                    if (_Font.IsStrikeThrough) _CellDivClassName.Append("s");
                }
                //Size
                _CellDivStyleStr.Append("font-size:");
                // Math.Round uses banker's rounding by default, so 10.5 becomes 10 and 11.5
                // becomes 12.
                _CellDivStyleStr.Append(Math.Round(_Font.Size));//IE doesn't handle non-integer pt sizes
                _CellDivStyleStr.Append("pt;");

                //Wrap.
                _CellDivStyleStr.Append("white-space:");
                _CellDivStyleStr.Append(CellStyle.Wrap ? "normal" : "nowrap");
                _CellDivStyleStr.Append(";");
            }
            else
            {
                if (_CellClassName.Length > 0) _CellClassName.Append(" ");
                // df marks a cell whose font and wrap match the default and were not written out.
                _CellClassName.Append("df");
            }
            if (!IgnoreIsDefault)
            {
                // With IgnoreIsDefault true the flag stays false, whatever the alignment.
                _NeedsSecondDiv = CheckNeedsSecondDiv(CellStyle.VerticalAlignment, _HorizontalAlignment, CellStyle.Wrap);
            }
        }
        #endregion

        #region Public functions
        public static AthenaAlignments CheckHorizontalAlignment(AthenaWorksheet Sheet, AthenaAlignments HorizontalAlignment, int RowIndex, int ColIndex)
        {
            // Only Auto is changed: a defined numeric cell becomes Far, while negative indices or
            // undefined cells keep Auto.
            if (HorizontalAlignment == AthenaAlignments.Auto && RowIndex >= 0 && ColIndex >= 0 && Sheet.IsCellDefined(RowIndex, ColIndex)
                && Sheet.GetCellAt(RowIndex, ColIndex).IsNumber)
            {
                 return AthenaAlignments.Far;
            }
            return HorizontalAlignment;
        }
        /// <summary>
        /// See if we need to output a second inner div so that the margins aren't affected by the outer div
        /// </summary>
        public static bool CheckNeedsSecondDiv(AthenaAlignments VerticalAlignment, AthenaAlignments HorizontalAlignment, bool IsWrap)
        {
            // Center with vertical Far returns true; Center with vertical Near or Auto returns
            // false unless the wrap rule below applies.
            if (VerticalAlignment != AthenaAlignments.Near && VerticalAlignment != AthenaAlignments.Auto && HorizontalAlignment == AthenaAlignments.Center)
            {
                return true;
            }
            if (IsWrap && VerticalAlignment == AthenaAlignments.Center)
            {
                // Wrapped text that is vertically centered also needs the inner div, whatever its
                // horizontal alignment.
                return true;
            }
            return false;

        }
        #endregion
        public String CellClassName 
        {
            get
            {
                return _CellClassName.ToString();
            }
        }
        public String CellStyleStr
        {
            get
            {
                return _CellStyleStr.ToString();
            }
        }
        public String CellDivClassName
        {
            get
            {
                return _CellDivClassName.ToString();
            }
        }
        public String CellDivStyleStr
        {
            get
            {
                return _CellDivStyleStr.ToString();
            }
        }
        public String CellDivStyleStr2
        {
            get
            {
                return _CellDivStyleStr2.ToString();
            }
        }
        /// <summary>
        /// Set by callers; the constructors never assign it.
        /// </summary>
        public String CellDivStyleStr2ClassName
        {
            get
            {
                return _CellDivStyleStr2ClassName.ToString();
            }
            set
            {
                _CellDivStyleStr2ClassName = value;
            }
        }
        public bool NeedsSecondDiv
        {
            get
            {
                return _NeedsSecondDiv;
            }
        }
        public String BackgroundColor
        {
            get
            {
                return _BackgroundColor;
            }
        }
        public String ForeColor
        {
            get
            {
                return _ForeColor;
            }
        }
        public AthenaAlignments HorizontalAlignment
        {
            get
            {
                return _HorizontalAlignment;
            }
        }
        public int Indentation
        {
            get
            {
                return _Indentation;
            }
        }
        public bool IsMerged
        {
            get
            {
                return _IsMerged;
            }
        }
        public int MergedRows
        {
            get
            {
                return _MergedRows;
            }
        }
        public int MergedCols
        {
            get
            {
                return _MergedCols;
            }
        }
        /// <summary>
        /// True only when the cell's override colour was used in place of the font colour.
        /// </summary>
        public bool IsColorOveride
        {
            get
            {
                return _IsColorOverride;
            }
        }
        #region Private functions
        /// <summary>
        /// Append a Class to the Class String 
        /// </summary>
        public void CellClassNameAppend(String NewText)
        {
            // Skips NewText when it equals the whole class string or appears after or before a
            // space, so adding "b" to "dc b" leaves it unchanged; on an empty list it always
            // appends.
            if (_CellClassName.Length == 0 ||
                (CellClassName != NewText && CellClassName.IndexOf(" " + NewText) == -1
                && CellClassName.IndexOf(NewText + " ") == -1))
            {
                if (_CellClassName.Length > 0) _CellClassName.Append(" ");
                _CellClassName.Append(NewText);
            }
        }
        /// <summary>
        /// Append a style to the second div style string
        /// </summary>
        public void CellDivStyleStr2Append(String StyleStr)
        {
            // Joins with a space, not a semicolon, so each StyleStr has to end with its own ";" to
            // keep declarations apart.
            if (_CellDivStyleStr2.Length > 0) _CellDivStyleStr2.Append(" ");
            _CellDivStyleStr2.Append(StyleStr);
        }

        #endregion
    }
}
