/*
 * Chooses the concrete formula cell class from the 8-byte result area of a formula record: bytes
 * 12 and 13 both 0xFF mark a non-numeric result whose kind byte 6 gives, and anything else is read
 * as a number. lastSaveStringValue is only used for string results.
 */
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet.Cells.FormulaCells
{
    internal class BiffFormulaCellFactory
    {
        /// <summary>
        /// 
        /// </summary>
        /// <param name="record"></param>
        /// <param name="lastSaveStringValue"></param>
        /// <param name="workbook"></param>
        /// <returns></returns>
        public static BiffFormulaCellRecord ToRecord(BiffRecord record, string lastSaveStringValue, XLWorkbook workbook)
        {
            // Every branch assigns a record, so the method never returns null.
            BiffFormulaCellRecord frmla = null;

            // The option flags are at offset 14. Flag 0x8 leads to the first branch below.
            int value = IntegerHelper.getInt2(record.Data, 14);
            if ((value & 0x8) != 0)
            {
                // Byte 6 value 0x00 means a string result, 0x02 an error and 0x03 an empty string;
                // each test also requires the 0xFF 0xFF marker.
                if(record.Data[6] == 0x00 && record.Data[12] == 0xFF && record.Data[13] == 0xFF)
                {
                    frmla = new BiffFormulaStringCellRecord(record,lastSaveStringValue, workbook);
                }
                else if (record.Data[6] == 0x02 && record.Data[12] == 0xFF && record.Data[13] == 0xFF)
                {
                    frmla = new BiffFormulaErrorCellRecord(record, workbook);
                }
                else if (record.Data[6] == 0x03 && record.Data[12] == 0xFF && record.Data[13] == 0xFF)
                {
                    // The empty string passed here does not matter, since the string record skips
                    // assigning its value when byte 6 is 0x03.
                    frmla = new BiffFormulaStringCellRecord(record, "", workbook);
                }
                else
                {
                    // Example: bytes 12 and 13 of 0x00 0x00 fail every marker test, so the 8 bytes
                    // from offset 6 are read as a double result.
                    frmla = new BiffFormulaNumberCellRecord(record, workbook);
                }
            }
            else
            {
                // This branch applies the same tests as the one above, so the flag at offset 14
                // does not change which class is built.
                if (record.Data[6] == 0x00 && record.Data[12] == 0xFF && record.Data[13] == 0xFF)
                {
                    frmla = new BiffFormulaStringCellRecord(record, lastSaveStringValue, workbook);
                }
                else if (record.Data[6] == 0x02 && record.Data[12] == 0xFF && record.Data[13] == 0xFF)
                {
                    frmla = new BiffFormulaErrorCellRecord(record, workbook);
                }
                else if (record.Data[6] == 0x03 && record.Data[12] == 0xFF && record.Data[13] == 0xFF)
                {
                    frmla = new BiffFormulaStringCellRecord(record, "", workbook);
                }
                else
                {
                    frmla = new BiffFormulaNumberCellRecord(record, workbook);
                }
            }

            return frmla;
        }
    }
}
