/*
 * Represents a text box shape, copying its text, alignments and rotation from a TXO record once in
 * the constructor and exposing them as read-only properties.
 */
using Agora.Common.XLSharp.Read.Records.Worksheet;

namespace Agora.Common.XLSharp.XLDrawings
{
    /// <summary>
    /// A text box on a sheet, with the text and alignment of its TXO record.
    /// </summary>
    public class XLTextbox : XLShapeBase
    {
        /// <summary>
        /// These defaults remain when no TXO record is given: empty text, left and top alignment,
        /// and the orientation enum's zero value.
        /// </summary>
        private string _text = "";
        private XLTextboxHorizontalAlignments _horizontalAlignment = XLTextboxHorizontalAlignments.Left;
        private XLTextboxVerticalAlignments _verticalAlignment = XLTextboxVerticalAlignments.Top;
        private XLTextboxOrientation _orientation;

        internal XLTextbox(XLWorksheet worksheet, BiffObjRecord objRecord, BiffTXORecord txo)
            : base(XLShapeTypes.Textbox, worksheet, objRecord)
        {
            // A null record is allowed and leaves the defaults; no later step fills these fields,
            // so what is set here is final.
            if (txo != null)
            {
                _text = txo.TextBuffer;
                _horizontalAlignment = txo.HorizontalAlignment;
                _verticalAlignment = txo.VerticalAlignment;
                _orientation = txo.TextRotation;
            }
        }

        internal override void InitalizeShape()
        {
        }

        public string Text { get { return _text; } }
        public XLTextboxHorizontalAlignments HorizontalAlignment { get { return _horizontalAlignment; } }
        public XLTextboxVerticalAlignments VerticalAlignment { get { return _verticalAlignment; } }
        public XLTextboxOrientation Orientation { get { return _orientation; } }
    }
}
