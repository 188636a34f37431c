/*
 * Copies a data-validation rule from a parsed DV record into read-only properties: the covered
 * rows and columns and the four prompt and error strings.
 */
using Agora.Common.XLSharp.Read.Records.Worksheet;

namespace Agora.Common.XLSharp
{
    /// <summary>
    /// A data validation rule of a sheet: the area it covers and its prompt and error texts.
    /// </summary>
    public class XLDataValidation
    {
        /// <summary>
        /// Row1 and Column1 become the first row and column, and Row2 and Column2 the last. The
        /// values are copied as they are, with no check that first comes before last.
        /// </summary>
        internal XLDataValidation(BiffDVRecord record)
        {
            FirstRow = record.Row1;
            LastRow = record.Row2;
            FirstColumn = record.Column1;
            LastColumn = record.Column2;
            InputTitle = record.InputTitle;
            InputMessage = record.InputMessage;
            ErrorTitle = record.ErrorTitle;
            ErrorMessage = record.ErrorMessage;
        }

        /// <summary>
        /// The setters are private, so an instance never changes after construction.
        /// </summary>
        public int FirstRow { get; private set; }
        public int LastRow { get; private set; }
        public int FirstColumn { get; private set; }
        public int LastColumn { get; private set; }
        public string InputTitle { get; private set; }
        public string InputMessage { get; private set; }
        public string ErrorTitle { get; private set; }
        public string ErrorMessage { get; private set; }
    }
}
