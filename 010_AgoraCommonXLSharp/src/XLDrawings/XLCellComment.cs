using Agora.Common.XLSharp.Read.Records.Worksheet;

namespace Agora.Common.XLSharp.XLDrawings
{
    /// <summary>
    /// A comment (note) attached to a cell: its text from the TXO record and its cell and author
    /// from the Note record.
    /// </summary>
    public class XLCellComment : XLShapeBase
    {
        private string _text = "";
        private string _author = "";
        private int _row = -1;
        private int _column = -1;
        private bool _isVisible;

        internal XLCellComment(XLWorksheet worksheet, BiffObjRecord objRecord, BiffTXORecord txo)
            : base(XLShapeTypes.CellComment, worksheet, objRecord)
        {
            if (txo != null) _text = txo.TextBuffer;
        }

        internal override void InitalizeShape()
        {
        }

        internal void SetNote(BiffNoteRecord note)
        {
            _row = note.Row;
            _column = note.Column;
            _author = note.Author;
            _isVisible = note.IsVisible;
        }

        public string Text { get { return _text; } }
        public string Author { get { return _author; } }
        public int Row { get { return _row; } }
        public int Column { get { return _column; } }
        public bool IsVisible { get { return _isVisible; } }
    }
}
