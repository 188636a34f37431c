/*
 * Steps through the records of a macro sheet from the workbook reader's current position and hands
 * each one back to the reader as an unsupported record.
 */
using Agora.Common.XLSharp.Read.Records;

namespace Agora.Common.XLSharp.Read
{
    internal class BiffMacroSheetReader
    {
        private XLWorksheet _worksheet;
        private BiffWorkbookReader _fileReader;

        private BiffMacroSheetReader(BiffWorkbookReader fileReader, XLWorksheet worksheet)
        {
            _fileReader = fileReader;
            _worksheet = worksheet;
                        
            LoadWorksheet();
        }

        protected void LoadWorksheet()
        {
            BiffRecord currentRecord = _fileReader.Current;

            BiffBaseRecord record = null;
            // The EOF test looks at the record fetched on the previous pass, so the EOF record
            // itself is fetched, wrapped and added before the loop ends; the reader's own EOF flag
            // stops the loop earlier if the stream runs out.
            while (!_fileReader.EOF && currentRecord.Code != (int)BiffRecordCodes.EOF)
            {
                currentRecord = _fileReader.Next();

                switch (currentRecord.Code)
                {
                    default:
                        record = new BiffUnsupportedRecord(currentRecord);
                        break;
                }

                _fileReader.AddRecord(record);
            }
        }

        public static void Read(BiffWorkbookReader fileReader, XLWorksheet worksheet)
        {
            BiffMacroSheetReader biffMacroSheetReader = new BiffMacroSheetReader(fileReader, worksheet);
            biffMacroSheetReader.LoadWorksheet();
        }
    }
}
