/*
 * Drives Excel over COM interop: it starts Excel and opens a workbook, opens an add-in and runs
 * its auto-open macros, saves and closes the workbook, then releases everything. Initialise fills
 * the caller's variables by reference, and the other methods take them back. ReleaseResource frees
 * them workbook first and Excel last.
 */
using System;
using System.Configuration;
using LansaRio.Common.Util.Logging;
using Microsoft.Office.Interop.Excel;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.util
{
    class ExcelFileHelper
    {
        /// <summary>
        /// Logger
        /// </summary>
        private static ISSLog s_log = new SSLog(typeof(ExcelFileHelper));

        /// <summary>
        /// A failed Open leaves oBook as it was, while oExcel and oBooks are already assigned and
        /// still need releasing.
        /// </summary>
        internal static void Initialise(ref Microsoft.Office.Interop.Excel.Application oExcel, ref Microsoft.Office.Interop.Excel.Workbooks oBooks, ref Microsoft.Office.Interop.Excel._Workbook oBook, string excelFileName)
        {
            s_log.Debug("Starting excel application...");
            oExcel = new Microsoft.Office.Interop.Excel.Application();
            oBooks = oExcel.Workbooks;
            s_log.Debug("Opening the excel file {0}...", excelFileName);
            oBook = oBooks.Open(excelFileName, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value);
        }

        /// <summary>
        /// The Vision add-in (LsAgXLB.xla) whose macros the jobs run: the host's appSettings key
        /// "ExcelFileHelper.PlugInFile", a path from the program's folder.
        /// </summary>
        internal static string PlugInFile
        {
            // A setting such as addins\x.xla resolves under the base folder, and an absolute
            // setting comes back unchanged. A missing key gives null, which Path.Combine rejects.
            get { return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ConfigurationManager.AppSettings["ExcelFileHelper.PlugInFile"]); }
        }

        internal static void LoadPlugIn(string xlaFile, Microsoft.Office.Interop.Excel.Application oExcel, Microsoft.Office.Interop.Excel.Workbooks oBooks)
        {
            // FileInfo.Name keeps only the file name, so C:\app\x.xla becomes x.xla, the key Excel
            // gives the opened workbook.
            string plugInName = new FileInfo(xlaFile).Name;
            s_log.Debug("Opening the plug-in file {0}...", plugInName);
            oBooks.Open(xlaFile, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value);
            s_log.Debug("Runing the auto macros...");
            // Workbooks opened through automation do not run their auto-open macros, so they are
            // started here.
            oExcel.Workbooks[plugInName].RunAutoMacros(Microsoft.Office.Interop.Excel.XlRunAutoMacro.xlAutoOpen);
        }

        internal static void SaveWorkbook(Microsoft.Office.Interop.Excel.Application oExcel, Microsoft.Office.Interop.Excel._Workbook oBook)
        {
            // Turning off alerts keeps Save and Close from waiting on a dialog, and both settings
            // stay off afterwards.
            oExcel.DisplayAlerts = false;
            oExcel.AlertBeforeOverwriting = false;
            oBook.Save();
            s_log.Debug("Closing the workbook...");
            oBook.Close(true, Missing.Value, Missing.Value);
        }


        /// <summary>
        /// Null arguments are skipped, so this also works after a partial Initialise. Errors are
        /// only logged, and the finally block still quits and releases Excel.
        /// </summary>
        internal static void ReleaseResource(ref Microsoft.Office.Interop.Excel.Application oExcel, ref Microsoft.Office.Interop.Excel.Workbooks oBooks, ref Microsoft.Office.Interop.Excel._Workbook oBook)
        {
            try
            {
                if (oBook != null)
                {
                    s_log.Debug("Releasing workbook...");
                    Marshal.ReleaseComObject(oBook);
                    oBook = null;
                }

                if (oBooks != null)
                {
                    s_log.Debug("Releasing workbooks...");
                    Marshal.ReleaseComObject(oBooks);
                    oBooks = null;
                }
            }
            catch (Exception ex)
            {
                s_log.Debug(ex);
            }
            finally
            {
                try
                {
                    if (oExcel != null)
                    {
                        oExcel.Quit();
                        s_log.Debug("Releasing excel object...");
                        Marshal.ReleaseComObject(oExcel);
                        oExcel = null;
                    }

                    s_log.Debug("GC...");
                    // Forces a collection so COM wrappers not released above, such as the one from
                    // the name lookup in LoadPlugIn, can be cleaned up.
                    GC.Collect();
                }
                catch (Exception ex)
                {
                    s_log.Debug(ex);
                }
            }
        }

    }
}
