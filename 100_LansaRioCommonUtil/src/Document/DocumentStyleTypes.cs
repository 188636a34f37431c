using System.Collections;
using System.Drawing;

namespace LansaRio.Common.Util.Document
{
	/// <summary>
	/// Generic font family of a text style; Unspecified leaves the inherited family.
	/// </summary>
	public enum FontFamily
	{
		Unspecified,
		Serif,
		SansSerif,
		Cursive,
		Fantasy,
		Monospace
	}

	/// <summary>
	/// Relative text size of a text style; Unspecified leaves the inherited size.
	/// </summary>
	public enum TextSize
	{
		Unspecified,
		XXSmall,
		XSmall,
		Small,
		Medium,
		Large,
		XLarge,
		XXLarge
	}

	/// <summary>
	/// Text face flags; TextStyle sets and clears each flag on its own, Unspecified is no flag.
	/// </summary>
	[System.Flags]
	public enum TextFace
	{
		Unspecified = 0,
		Bold = 1,
		Italic = 2,
		Underline = 4,
		Subscript = 8,
		Superscript = 16
	}

	/// <summary>
	/// Horizontal alignment of a paragraph, table or cell.
	/// </summary>
	public enum TextHAlign
	{
		Unspecified,
		Left,
		Center,
		Right
	}

	/// <summary>
	/// Vertical alignment of a table cell.
	/// </summary>
	public enum TextVAlign
	{
		Unspecified,
		Top,
		Middle,
		Bottom
	}

	/// <summary>
	/// Whether the text of a table cell wraps.
	/// </summary>
	public enum WrapMode
	{
		Unspecified,
		Wrap,
		NoWrap
	}

	/// <summary>
	/// Colour helpers for the HTML output.
	/// </summary>
	public sealed class ColourUtil
	{
		private ColourUtil() {}

		/// <summary>
		/// The colour as an HTML hex string, e.g. "#FF0000".
		/// </summary>
		public static string GetHTMLString(Color colour)
		{
			return "#" + colour.R.ToString("X2") + colour.G.ToString("X2") + colour.B.ToString("X2");
		}
	}

	/// <summary>
	/// Named table styles of a document.
	/// </summary>
	public class TableStyleCollection
	{
		private Hashtable _styles = null;

		public TableStyle this[string styleName] 
		{
			get
			{
				if (_styles!=null)
				{
					return (TableStyle)_styles[styleName];
				}
				else
					return null;
			}
			set
			{
				if (_styles==null)
				{
					_styles = new Hashtable(); 
				}
				_styles[styleName] = value;            
			}
		}
	}

	/// <summary>
	/// Receives the callbacks of a DocumentIterator walk, in document order.
	/// </summary>
	public interface IDocumentContentHandler
	{
		void OnDocumentStart(Document doc);
		void OnDocumentEnd(Document doc);
		void OnSectionStart(Section section);
		void OnSectionEnd(Section section);
		void OnParagraphStart(Paragraph paragraph);
		void OnParagraphEnd(Paragraph paragraph);
		void OnTableStart(Table table);
		void OnTableEnd(Table table);
		void OnTableRowStart(Table table, int row);
		void OnTableRowEnd(Table table, int row);
		void OnTableCellStart(Table table, int row, int col, TableCell cell);
		void OnTableCellEnd(Table table, int row, int col, TableCell cell);
		void OnTextElementStart(TextElement text);
		void OnTextElementEnd(TextElement text);
	}
}
