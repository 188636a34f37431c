/*
 * Defines seven named integer codes for Word and rich-text document nodes, including archived and
 * published variants.
 */
using System.Windows.Forms;

namespace Agora.ReportDesk.Documents.Word
{
    public enum WordNodeTypes
    {
        /// <summary>
        /// Explicit values keep each member's number fixed even if members are reordered.
        /// </summary>
        WordDocument = 0,
        RichTextDocument = 1,
        Archives = 2,
        ArchivedWordDocument = 3,
        ArchivedRichTextDocument = 4,
        PublishedWordDocument = 5,
        PublishedRichTextDocument = 6,
    }
}
