using System;
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model;
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.util;
using Microsoft.Office.Interop.Excel;
using LansaRio.Common.Util.Error;
using LansaRio.Common.Util.Logging;

namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.ExcelPlugin {
    /// <summary>
    /// Runs the Vision add-in's macros in Excel: the login check, and the recalculation of a whole
    /// workbook or of the chosen worksheets, which is then saved in place.
    /// </summary>
    public class ExcelMacroExecutor {
        private static readonly string VALIDATE_USER_MACRO = "'LsAgXLB.xla'!AgXLB_ValidateUser";
        private static readonly string RECALCULATE_WORKBOOK_MACRO = "'LsAgXLB.xla'!AgXLB_RecalculateWorkbook";
        private static readonly string RECALCULATE_WORKSHEET_MACRO = "'LsAgXLB.xla'!AgXLB_RecalculateWorksheet";

        private static ISSLog s_log = new SSLog(typeof(ExcelMacroExecutor));

        /// <summary>
        /// Throws InvalidUserOrPasswordException when the add-in does not accept the login.
        /// </summary>
        public void ValidateUser(string user, string password, Application xl, Workbooks books, _Workbook book) {
            ArgumentHelper.CheckNotNullOrEmpty("user", user);
            ArgumentHelper.CheckNotNull("password", password);
            s_log.Debug("Validate the user {0} in {1}...", user, book.Name);
            object valid = xl.Run(VALIDATE_USER_MACRO, user, password);
            if (!(valid is bool) || !(bool) valid) {
                s_log.Error("The user {0} could not be validated.", user);
                throw new InvalidUserOrPasswordException();
            }
        }

        /// <summary>
        /// Recalculates the file for the extraction; the result stays in the same file.
        /// </summary>
        public void ExtractExcel(string srcFile, ExcelExecuteOption option) {
            RecalculteExcel(srcFile, option);
        }

        /// <summary>
        /// Recalculates the workbook, or each selected worksheet, and saves it in place. Every
        /// failure other than an SSException comes back as ExcelExecuteException.
        /// </summary>
        public void RecalculteExcel(string excelFileName, ExcelExecuteOption option) {
            ArgumentHelper.CheckNotNullOrEmpty("excelFileName", excelFileName);
            ArgumentHelper.CheckNotNull("option", option);

            Application xl = null;
            Workbooks books = null;
            _Workbook book = null;
            try {
                ExcelFileHelper.Initialise(ref xl, ref books, ref book, excelFileName);
                ExcelFileHelper.LoadPlugIn(ExcelFileHelper.PlugInFile, xl, books);
                ValidateUser(option.VisionUser, option.VisionPassword, xl, books, book);
                if (option.ExecuteFlag == ExcelExecuteFlag.Workbook) {
                    s_log.Debug("Recalculate the workbook {0}...", book.Name);
                    xl.Run(RECALCULATE_WORKBOOK_MACRO, book.Name);
                } else {
                    foreach (ExcelWorksheet sheet in option.Worksheets) {
                        if (sheet.IsSelectedToExceute) {
                            s_log.Debug("Recalculate the worksheet {0}...", sheet.Name);
                            xl.Run(RECALCULATE_WORKSHEET_MACRO, book.Name, sheet.Name);
                        }
                    }
                }
                ExcelFileHelper.SaveWorkbook(xl, book);
            } catch (SSException e) {
                s_log.Error(e);
                throw;
            } catch (Exception e) {
                s_log.Error(e);
                throw new ExcelExecuteException(excelFileName, e);
            } finally {
                ExcelFileHelper.ReleaseResource(ref xl, ref books, ref book);
            }
        }
    }
}
