/*
 * Turns a Document tree into one HTML string. ToHTML walks the document with a DocumentIterator,
 * which calls back into the private DocHandler, and each start/end callback pair appends opening
 * and closing markup to one shared StringBuilder. The output nests correctly only when the
 * iterator delivers start and end calls in matching order. Sections, paragraphs, tables and text
 * elements resolve a named style against the document's style collections and keep their inline
 * style when the name is not found. Text styles become inline CSS through BuildTextStyle, and text
 * content is HTML-escaped before it is appended.
 */
namespace LansaRio.Common.Util.Document {
  using System.Text;

 /**
  * Converts a Document tree to it's HTML representation.
  *
  */
 public class HtmlConverter {

  /**
   * Creates a HTML representation of this Document.
   *
   * @return A string containing the HTML text for the Document.
   * @Document
   */
  public static string ToHTML(Document doc) {
   DocumentIterator iter = new DocumentIterator();
   // The handler keeps the document so its callbacks can look up named styles in DocumentStyles.
   DocHandler handler = new DocHandler(doc);
   iter.WalkDocument(doc, handler);
   // The buffer is created in OnDocumentStart, so Text can only be read after the walk has fired
   // that callback.
   return handler.Text;
  }

  private class DocHandler : DocumentContentHandlerAdapter {

   public DocHandler(Document doc) {
    m_doc = doc;
   }

   /// <summary>
   /// Starts a fresh buffer, so any earlier output is discarded. It then opens a body with an
   /// optional page background, and an inner div with 8px padding plus the document-level text
   /// style.
   /// </summary>
   public override void OnDocumentStart(Document doc) {
    m_str = new StringBuilder();
    m_str.Append("<body");
    if (!doc.PaperColour.Empty) {
     m_str.Append(" style='background-color:");
     m_str.Append(ColourUtil.GetHTMLString(doc.PaperColour.Colour));
     m_str.Append("'");
    }
    m_str.Append(" scroll='auto'>");

    m_str.Append("<div style='padding:8px");
    if (!doc.TextStyle.Empty) {
     m_str.Append("; ");
     m_str.Append(BuildTextStyle(doc.TextStyle));
    }

    m_str.Append("'>");

    // The title goes through the same text element callbacks as body text, so it gets the same
    // style lookup and escaping, and is then followed by an <hr/>.
    if (doc.Title != null) {
      OnTextElementStart(doc.Title);
      OnTextElementEnd(doc.Title);
      m_str.Append(HtmlUtil.LineSeparator());
    }
   }

   /// <summary>
   /// Closes the inner div and the body opened in OnDocumentStart, in reverse order.
   /// </summary>
   public override void OnDocumentEnd(Document doc) {
    m_str.Append("</div>");
    m_str.Append("</body>");
   }

   public override void OnSectionStart(Section section) {
    m_str.Append("<div");

    SectionStyle style = section.Style;
    if (style.StyleName != null) {
     SectionStyle lookedUpStyle = m_doc.DocumentStyles.SectionStyles[style.StyleName];
     if (lookedUpStyle != null) {
      style = lookedUpStyle;
     }
    }
    StringBuilder styleStr = new StringBuilder();
    
    // Indent counts steps of 40px, so an indent of 2 gives padding-left:80px, and zero or a
    // negative indent adds nothing.
    if (style.Indent > 0) {
     styleStr.Append("padding-left:" + (style.Indent * 40) + "px");
    }

    if (!style.BackgroundColour.Empty) {
      // A "; " separator is added only when an earlier entry exists, so the style text never
      // starts with a separator.
      if (styleStr.Length > 0) {
        styleStr.Append("; ");
      }

      styleStr.Append("background-color:");
      styleStr.Append(ColourUtil.GetHTMLString(style.BackgroundColour.Colour));
    }

    // When no style entry was produced, the style attribute is left out entirely.
    if (styleStr.Length > 0) {
     m_str.Append(" style='");
     m_str.Append(styleStr);
     m_str.Append("'");
    }
    m_str.Append(">");

    // Each SpaceBefore unit adds one <br> inside the div, ahead of the section content.
    for (int i = 0; i < style.SpaceBefore; i++) {
      m_str.Append("<br>");
    }
   }

   /// <summary>
   /// The named style is resolved again here because the start callback does not keep it;
   /// SpaceAfter then adds one &lt;br&gt; per unit before the closing div.
   /// </summary>
   public override void OnSectionEnd(Section section) {
    SectionStyle style = section.Style;
    if (style.StyleName != null) {
     SectionStyle lookedUpStyle = m_doc.DocumentStyles.SectionStyles[style.StyleName];
     if (lookedUpStyle != null) {
      style = lookedUpStyle;
     }
    }

    for (int i = 0; i < style.SpaceAfter; i++) {
      m_str.Append("<br>");
    }
    m_str.Append("</div>");
   }

   public override void OnParagraphStart(Paragraph paragraph) {
    m_str.Append("<div");

    ParagraphStyle style = paragraph.Style;
    if (style.StyleName != null) {
     ParagraphStyle lookedUpStyle = m_doc.DocumentStyles.ParagraphStyles[style.StyleName];
     if (lookedUpStyle != null) {
      style = lookedUpStyle;
     }
    }

    StringBuilder styleStr = new StringBuilder();
    if (style.Indent > 0) {
     styleStr.Append("padding-left:" + (style.Indent * 40) + "px");
    }

    // Unspecified alignment writes no text-align entry at all.
    if (style.HorizAlign != TextHAlign.Unspecified) {
      if (styleStr.Length > 0) {
        styleStr.Append("; ");
      }
      styleStr.Append("text-align:");
      switch (style.HorizAlign) {
      case TextHAlign.Left:
	styleStr.Append("left");
	break;
      case TextHAlign.Center:
	styleStr.Append("center");
	break;
      case TextHAlign.Right:
	styleStr.Append("right");
	break;
      }
    }

    if (!style.BackgroundColour.Empty) {
      if (styleStr.Length > 0) {
        styleStr.Append("; ");
      }

      styleStr.Append("background-color:");
      styleStr.Append(ColourUtil.GetHTMLString(style.BackgroundColour.Colour));
    }

    // The paragraph's own text style is added last. An empty result from BuildTextStyle adds
    // nothing.
    string textStyle = BuildTextStyle(style.TextStyle);
    if (textStyle.Length > 0) {
      if (styleStr.Length > 0) {
        styleStr.Append("; ");
      }
      styleStr.Append(textStyle);
    }

    if (styleStr.Length > 0) {
     m_str.Append(" style='");
     m_str.Append(styleStr);
     m_str.Append("'");
    }
    m_str.Append(">");

    if (style.SpaceBefore > 0) {
     for (int i = 0; i < style.SpaceBefore; i++) {
      m_str.Append("<br>");
     }
    }
   }

   /// <summary>
   /// Every paragraph ends with one &lt;br&gt; plus one more per SpaceAfter unit, so SpaceAfter 2
   /// gives three. SpaceAfter is read from the paragraph's own style, not from the named style
   /// looked up in OnParagraphStart.
   /// </summary>
   public override void OnParagraphEnd(Paragraph paragraph) {
    m_str.Append("<br>");
    ParagraphStyle style = paragraph.Style;
    if (style.SpaceAfter > 0) {
     for (int i = 0; i < style.SpaceAfter; i++) {
      m_str.Append("<br>");
     }
    }
    m_str.Append("</div>");
   }

   /// <summary>
   /// Set when OnTextElementStart opens a span, so that OnTextElementEnd knows whether to close
   /// one. It is a single flag, so it tracks one open span at a time.
   /// </summary>
   private bool _textElementSpanOpen;
   /// <summary>
   /// Builds semicolon-separated CSS from only the parts flagged by the Has* properties, and
   /// returns an empty string when none is set. For example, TextSize Large with Bold only gives
   /// "font-size:16pt; font-weight:bold; font-style:normal".
   /// </summary>
   private string BuildTextStyle(TextStyle style) {
    StringBuilder str = new StringBuilder();
    if (style.HasFontFamily) {
	str.Append("font-family:");
     switch (style.FontFamily) {
       case FontFamily.Serif:
        str.Append("serif");
        break;
       case FontFamily.SansSerif:
        str.Append("sans-serif");
        break;
       case FontFamily.Cursive:
        str.Append("cursive");
        break;
       case FontFamily.Fantasy:
        str.Append("fantasy");
        break;
       case FontFamily.Monospace:
        str.Append("monospace");
        break;
     }
    }

    // TextSize maps to fixed point sizes, from 8pt for XXSmall up to 24pt for XXLarge.
    if (style.HasTextSize) {
     if (str.Length > 0) {
	str.Append("; ");
     }
     str.Append("font-size:");
     switch (style.TextSize) {
       case TextSize.XXSmall:
	str.Append("8pt");
	break;
       case TextSize.XSmall:
	str.Append("10pt");
	break;
       case TextSize.Small:
	str.Append("12pt");
	break;
       case TextSize.Medium:
	str.Append("14pt");
	break;
       case TextSize.Large:
	str.Append("16pt");
	break;
       case TextSize.XLarge:
	str.Append("20pt");
	break;
       case TextSize.XXLarge:
	str.Append("24pt");
	break;
     }
    }

    // A set text face writes weight and style both ways, so normal values override inherited bold
    // or italic. Underline is only ever added, never reset.
    if (style.HasTextFace) {
     if (str.Length > 0) {
      str.Append("; ");
     }

     if (style.Bold) {
	str.Append("font-weight:bold");
     } else {
       str.Append("font-weight:normal");
     }

     str.Append("; ");
     if (style.Italic) {
	str.Append("font-style:italic");
     } else {
       str.Append("font-style:normal");
     }

     if (style.Underline) {
      str.Append("; text-decoration:underline");
     }
    }

    if (style.HasTextColour) {
      if (str.Length > 0) {
        str.Append("; ");
      }
      str.Append(" color:" + ColourUtil.GetHTMLString(style.TextColour.Colour));
    }

    if (style.HasBackgroundColour) {
      if (str.Length > 0) {
        str.Append("; ");
      }
      str.Append(" background-color:" + ColourUtil.GetHTMLString(style.BackgroundColour.Colour));
    }

    return str.ToString();
   }

   /// <summary>
   /// Wraps the table in a div that carries the indent (40px per step). The table gets its column
   /// count, optional alignment, a border only when the width is above zero, and cellspacing, which
   /// is always written, even when zero.
   /// </summary>
   public override void OnTableStart(Table table) {
    m_str.Append("<div");
    
    // Supports named styles.
    TableStyle tableStyle = table.Style;
    if (tableStyle.StyleName != null) {
     TableStyle style = m_doc.DocumentStyles.TableStyles[tableStyle.StyleName];
     if (style != null) {
      tableStyle = style;
     }
    }

    if (tableStyle.Indent > 0) {
     m_str.Append(" style='");
     m_str.Append("padding-left:");
      m_str.Append(tableStyle.Indent * 40);
     m_str.Append("px'");
    }
    m_str.Append(">");
    
    m_str.Append("<table cols='" + table.Columns + "'");

    if (tableStyle.HorizAlign != TextHAlign.Unspecified) {
      m_str.Append(" align='");
      switch (tableStyle.HorizAlign) {
	case TextHAlign.Left:
	  m_str.Append("left");
	  break;
	case TextHAlign.Center:
	  m_str.Append("center");
	  break;
	case TextHAlign.Right:
	  m_str.Append("right");
	  break;
      }
      m_str.Append("'");
    }

    if (tableStyle.BorderWidth > 0) {
     m_str.Append(" border='" + tableStyle.BorderWidth + "'");
    }

    m_str.Append(" cellspacing='" + tableStyle.CellSpacing + "'");

    StringBuilder str = new StringBuilder();
    if (!tableStyle.BackgroundColour.Empty) {
      if (str.Length > 0) {
        str.Append("; ");
      }
      str.Append("background-color:");
      str.Append(ColourUtil.GetHTMLString(tableStyle.BackgroundColour.Colour));
    }

    if (str.Length > 0) {
     m_str.Append(" style='");
     m_str.Append(str);
     m_str.Append("'");
    }

    m_str.Append(">");

    // The caption paragraph is rendered here by calling the paragraph and text element callbacks
    // directly. This gives it the same styling as body paragraphs, inside <caption> and ahead of
    // <tbody>.
    if (table.Caption != null) {
      m_str.Append("<caption style='vertical-align:bottom'>");
      OnParagraphStart(table.Caption);
      TextElement[] texts = table.Caption.TextElements;
      foreach (TextElement text in texts) {
	OnTextElementStart(text);
	OnTextElementEnd(text);
      }
      OnParagraphEnd(table.Caption);
      m_str.Append("</caption>");
    }
    // The tbody, table and wrapper div are closed together in OnTableEnd.
    m_str.Append("<tbody>");
   }

   public override void OnTableEnd(Table table) {
    m_str.Append("</tbody>");
    m_str.Append("</table>");
    m_str.Append("</div>");
   }

   public override void OnTableRowStart(Table tabel, int row) {
    m_str.Append("<tr>");
   }

   public override void OnTableRowEnd(Table tabel, int row) {
    m_str.Append("</tr>");
   }

   /// <summary>
   /// A null cell gets a bare &lt;td&gt;. Otherwise the cell's own alignment, wrap mode and
   /// background win, and unset values are filled from one table-level cell style: the
   /// column-header style for row 0, else the row-header style for column 0, else the default cell
   /// style. The text style comes only from that table-level style.
   /// </summary>
   public override void OnTableCellStart(Table table, int row, int col, TableCell cell) {
    if (cell == null) {
      m_str.Append("<td>");
    } else {
     TableStyle tableStyle = table.Style;
     if (tableStyle.StyleName != null) {
      TableStyle namedStyle = m_doc.DocumentStyles.TableStyles[tableStyle.StyleName];
      if (namedStyle != null) {
       tableStyle = namedStyle;
      }
     }
     TableCellStyle defRowStyle = tableStyle.DefaultCellStyle;
     TextStyle txtStyle = null;
     TableCellStyle rowHeaderStyle = tableStyle.RowHeaderCellStyle;
     TableCellStyle colHeaderStyle = tableStyle.ColumnHeaderCellStyle;

     TextHAlign align = cell.Style.HorzAlign;
     TextVAlign vAlign = cell.Style.VertAlign;
     WrapMode wrapMode = cell.Style.WrapMode;
     ColourSpecifier bkgdColour = cell.Style.BackgroundColour;
     // Row 0 is tested first, so the top-left cell takes the column-header style when one exists.
     // If there is none, row 0 column 0 falls through to the row-header style.
     if (row == 0 && colHeaderStyle != null) {
      txtStyle = colHeaderStyle.TextStyle;
      if (align == TextHAlign.Unspecified) {
       align = colHeaderStyle.HorzAlign;
      }
      if (vAlign == TextVAlign.Unspecified) {
       vAlign = colHeaderStyle.VertAlign;
      }
      if (wrapMode == WrapMode.Unspecified) {
       wrapMode = colHeaderStyle.WrapMode;
      }
      if (bkgdColour.Empty) {
       bkgdColour = colHeaderStyle.BackgroundColour;
      }
     } else if (col == 0 && rowHeaderStyle != null) {
      txtStyle = rowHeaderStyle.TextStyle;
      if (align == TextHAlign.Unspecified) {
       align = rowHeaderStyle.HorzAlign;
      }
      if (vAlign == TextVAlign.Unspecified) {
       vAlign = rowHeaderStyle.VertAlign;
      }
      if (wrapMode == WrapMode.Unspecified) {
       wrapMode = rowHeaderStyle.WrapMode;
      }
      if (bkgdColour.Empty) {
       bkgdColour = rowHeaderStyle.BackgroundColour;
      }
     } else if (defRowStyle != null) {
      txtStyle = defRowStyle.TextStyle;
      if (align == TextHAlign.Unspecified) {
       align = defRowStyle.HorzAlign;
      }
      if (vAlign == TextVAlign.Unspecified) {
       vAlign = defRowStyle.VertAlign;
      }
      if (wrapMode == WrapMode.Unspecified) {
       wrapMode = defRowStyle.WrapMode;
      }
      if (bkgdColour.Empty) {
       bkgdColour = defRowStyle.BackgroundColour;
      }
     }

     m_str.Append("<td");
     // Spans of 1 or less write no attribute.
     if (cell.HorizSpan > 1) {
      m_str.Append(" colspan='");
      m_str.Append(cell.HorizSpan);
      m_str.Append("'");
     }
     if (cell.VertSpan > 1) {
      m_str.Append(" rowspan='");
      m_str.Append(cell.VertSpan);
      m_str.Append("'");
     }

     if (align != TextHAlign.Unspecified) {
      m_str.Append(" align='");
      switch (align) {
	case TextHAlign.Left:
	  m_str.Append("left");
	  break;
	case TextHAlign.Center:
	  m_str.Append("center");
	  break;
	case TextHAlign.Right:
	  m_str.Append("right");
	  break;
      }
      m_str.Append("'");
     }

     if (vAlign != TextVAlign.Unspecified) {
      m_str.Append(" valign='");
      switch (vAlign) {
	case TextVAlign.Top:
	  m_str.Append("top");
	  break;
	case TextVAlign.Middle:
	  m_str.Append("middle");
	  break;
	case TextVAlign.Bottom:
	  m_str.Append("bottom");
	  break;
      }
      m_str.Append("'");
     }

     if (!bkgdColour.Empty) {
      m_str.Append(" bgcolor='");
      m_str.Append(ColourUtil.GetHTMLString(bkgdColour.Colour));
      m_str.Append("'");
     }

     // Wrap mode is written as a noWrap attribute: Wrap gives 'false' and NoWrap gives 'true'.
     if (wrapMode != WrapMode.Unspecified) {
      switch (wrapMode) {
	case WrapMode.Wrap:
	  m_str.Append(" noWrap='false'");
	  break;
	case WrapMode.NoWrap:
	  m_str.Append(" noWrap='true'");
	  break;
      }
     }

     // Padding CSS comes first, and the text style is appended after a "; " separator.
     StringBuilder style = new StringBuilder();
     style.Append(CellPaddingStyle(tableStyle, cell));

     if (txtStyle != null) {
      string str = BuildTextStyle(txtStyle);
      if (str.Length > 0) {
       style.Append("; ");
       style.Append(str);
      }
     }

     if (style.Length > 0) {
      m_str.Append(" style='");
      m_str.Append(style);
      m_str.Append("'");
     }

     m_str.Append(">");
    }
   }

   /// <summary>
   /// Computes padding only from the table's default paddings. It returns empty when all four are
   /// 1. Otherwise it uses the shortest CSS shorthand: one value when all are equal, two when top
   /// equals bottom and left equals right, three when only left equals right, and four in
   /// top-right-bottom-left order otherwise. For example, top 2, left 3, right 3, bottom 4 gives
   /// "padding:2px 3px 4px".
   /// </summary>
   private StringBuilder CellPaddingStyle(TableStyle tableStyle, TableCell cell) {
    StringBuilder style = new StringBuilder();
    int topPadding = tableStyle.DefaultCellTopPadding;
    int leftPadding = tableStyle.DefaultCellLeftPadding;
    int bottomPadding = tableStyle.DefaultCellBottomPadding;
    int rightPadding = tableStyle.DefaultCellRightPadding;

    if (topPadding != 1 || leftPadding != 1 || bottomPadding != 1 || rightPadding != 1) {
      if (topPadding == leftPadding && bottomPadding == leftPadding && rightPadding == leftPadding) {
        style.Append("padding:");
        style.Append(leftPadding);
        style.Append("px");
      } else if (rightPadding == leftPadding) {
        if (topPadding == bottomPadding) {
          style.Append("padding:");
          style.Append(topPadding);
          style.Append("px ");
          style.Append(leftPadding);
          style.Append("px");
        } else {
          style.Append("padding:");
          style.Append(topPadding);
          style.Append("px ");
          style.Append(leftPadding);
          style.Append("px ");
          style.Append(bottomPadding);
          style.Append("px");
        }
      } else {
        style.Append("padding:");
        style.Append(topPadding);
        style.Append("px ");
        style.Append(rightPadding);
        style.Append("px ");
        style.Append(bottomPadding);
        style.Append("px ");
        style.Append(leftPadding);
        style.Append("px");
      }
    }
    return style;
   }

   public override void OnTableCellEnd(Table tabel, int row, int col, TableCell cell) {
    m_str.Append("</td>");
   }

   /// <summary>
   /// Resolves a named text style and wraps the text in a span only when that style produces CSS.
   /// The text itself is always escaped, so "a&lt;b" is written as "a&amp;lt;b".
   /// </summary>
   public override void OnTextElementStart(TextElement text) {
    TextStyle style = text.Style;
    if (style.StyleName != null) {
     TextStyle lookedUpStyle = m_doc.DocumentStyles.TextStyles[style.StyleName];
     if (lookedUpStyle != null) {
      style = lookedUpStyle;
     }
    }
    string styleStr = BuildTextStyle(style);
    if (styleStr.Length > 0) {
     m_str.Append("<span style='");
     m_str.Append(styleStr);
     m_str.Append("'>");
     _textElementSpanOpen = true;
    }
    m_str.Append(HtmlUtil.StringToHTMLString(text.Text));
   }

   /// <summary>
   /// Closes the span only if the matching start opened one, then clears the flag for the next
   /// element.
   /// </summary>
   public override void OnTextElementEnd(TextElement text) {
    if (_textElementSpanOpen) {
     m_str.Append("</span>");
     _textElementSpanOpen = false;
    }
   }

   // Acessors
   public string Text {
    get {
     return m_str.ToString();
    }
   }

   private StringBuilder m_str;
   private Document m_doc;
  }
 }
}
