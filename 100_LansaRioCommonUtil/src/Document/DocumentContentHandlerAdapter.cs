/*
 * Supplies empty virtual bodies for each IDocumentContentHandler callback, so a handler can
 * subclass this and override only the start and end events it needs.
 */
namespace LansaRio.Common.Util.Document
{
	public class DocumentContentHandlerAdapter : IDocumentContentHandler
	{
		public virtual void OnDocumentStart(Document doc) {}
		public virtual void OnDocumentEnd(Document doc) {}
		public virtual void OnSectionStart(Section section) {}
		public virtual void OnSectionEnd(Section section) {}
		public virtual void OnParagraphStart(Paragraph paragraph) {}
		public virtual void OnParagraphEnd(Paragraph paragraph) {}
		public virtual void OnTableStart(Table table) {}
		public virtual void OnTableEnd(Table table) {}
		public virtual void OnTableRowStart(Table tabel, int row) {}
		public virtual void OnTableRowEnd(Table tabel, int row) {}
		/// <summary>
		/// DocumentIterator passes table[row, col] as the cell, which is null where the table holds
		/// no cell at that position.
		/// </summary>
		public virtual void OnTableCellStart(Table tabel, int row, int col, TableCell cell) {}
		public virtual void OnTableCellEnd(Table tabel, int row, int col, TableCell cell) {}
		public virtual void OnTextElementStart(TextElement text) {}
		public virtual void OnTextElementEnd(TextElement text) {}
	}
}
