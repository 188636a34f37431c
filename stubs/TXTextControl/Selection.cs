// Stand-in for TX Text Control .NET (TXTextControl.Selection, ListFormat and ParagraphFormat): the
// formatting at the caret that a form's designer code gives the control. The stand-in keeps the
// values; its HTML save doesn't use them.
using System.Drawing;

namespace TXTextControl
{
    public class Selection
    {
        public string FontName { get; set; }
        public int FontSize { get; set; }
        public Color ForeColor { get; set; }
        public Color TextBackColor { get; set; }
        public string FormattingStyle { get; set; }
        public string Text { get; set; }
        public ListFormat ListFormat { get; set; }
        public ParagraphFormat ParagraphFormat { get; set; }
    }

    public class ListFormat
    {
        public char CharAfterNumber { get; set; }
        public int HangingIndent { get; set; }
    }

    public class ParagraphFormat
    {
        public int AbsoluteLineSpacing { get; set; }
    }
}
