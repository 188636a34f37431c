/*
 * Opens a workbook in a COM-created Excel application, loads a plug-in and runs user validation
 * through a macro executor. It then collects the names of the workbook's ordinary sheets into an
 * ExcelExecuteOption, skipping two reserved sheet names. The workbook is saved before the option
 * is returned, and the COM objects are released whether the call succeeds or fails.
 */
using System;
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model;
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.util;
using Microsoft.Office.Interop.Excel;
using LansaRio.Common.Util.Error;
using LansaRio.Common.Util.Logging;

namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.ExcelPlugin {
    public class ExcelFileParser {
        private static readonly string XLB_SHEET_NAME = "Ls_XLB_WorkbookFile";
        private static readonly string XLA_SHEET_NAME = "Ls_AgXLB_WorkbookFile";

        private static ISSLog s_log = new SSLog(typeof(ExcelFileParser));

        public static ExcelExecuteOption LoadExcelFileInfo(string excelFileName, string user, string password) {
            ArgumentHelper.CheckNotNullOrEmpty("excelFileName", excelFileName);

            ExcelExecuteOption option = new ExcelExecuteOption();

            s_log.Debug("Starting excel application...");
            // The application is created from a fixed CLSID. The collection and workbook are kept
            // in variables so that the finally block can release each of them.
            Application xl = (Application) Activator.CreateInstance(ComClass.GetTypeFromCLSID(new Guid("00024500-0000-0000-C000-000000000046")));
            Workbooks books = xl.Workbooks;
            _Workbook book = null;
            try {
                s_log.Debug("Open file {0}", excelFileName);
                book = books.Open(excelFileName);
                ExcelFileHelper.LoadPlugIn(ExcelFileHelper.PlugInFile, xl, books);
                new ExcelMacroExecutor().ValidateUser(user, password, xl, books, book);

                foreach (_Worksheet sheet in book.Sheets) {
                    if (sheet.Name != XLA_SHEET_NAME && sheet.Name != XLB_SHEET_NAME) {
                        s_log.Verbose("sheet name : {0}", sheet.Name);
                        option.AddWorksheet(new ExcelWorksheet {Name = sheet.Name});
                    }
                }

                ExcelFileHelper.SaveWorkbook(xl, book);
                return option;
            } catch (SSException e) {
                s_log.Error(e);
                throw;
            } catch (Exception e) {
                s_log.Error(e);
                throw new ExcelParseException(excelFileName, e);
            } finally {
                s_log.Debug("Releasing resource...");
                // This runs after both a return and a throw, and book is still null if Open
                // failed.
                ExcelFileHelper.ReleaseResource(ref xl, ref books, ref book);
            }
        }
    }
}
