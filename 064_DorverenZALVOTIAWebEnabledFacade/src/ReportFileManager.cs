/*
 * Manages per-report folders under a temp root. Each stored upload gets a fresh GUID-named
 * subfolder, and later calls find that folder and the report file inside it by GUID and can zip
 * the folder's contents. Every GUID and file name is checked by CombineWithinDir so that it
 * resolves to a path inside its parent folder. ReportFileCleaner later deletes these folders from
 * the same root.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using ICSharpCode.SharpZipLib.Core;
using ICSharpCode.SharpZipLib.Zip;
using LansaRio.Common.Util.Error;
using LansaRio.Common.Util.Logging;

namespace Dorveren.ZALVOTIA.WebEnabled.Facade.ICEFile
{
    public class ReportFileManager
    {
        /// <summary>
        /// XL matches .xls and .xlsx files, and ICE matches .ice files.
        /// </summary>
        public enum ReportFileType
        {
            XL,
            ICE
        }

        /// <summary>
        /// The appSettings key "ReportFileManager.TempReportFileStoringPath" points the folder
        /// elsewhere.
        /// </summary>
        internal static readonly String TEMP_REPORT_FILE_STORING_PATH = ConfigurationManager.AppSettings["ReportFileManager.TempReportFileStoringPath"] ?? @"c:\VisionTemp";

        private static ISSLog s_log = new SSLog(typeof(ReportFileManager));

        /// <summary>
        /// Rejects a null or empty GUID, a GUID that escapes the root (such as "..\x") with
        /// ArgumentException, and a missing folder with ReportFileContaningDirNotFoundException. It
        /// returns the root joined to the GUID as given, not the normalized path.
        /// </summary>
        public String GetFullReportFilePath(String guid)
        {
            ArgumentHelper.CheckNotNullOrEmpty("guid", guid);

            String fullDir = TEMP_REPORT_FILE_STORING_PATH + "\\" + guid;

            // The result is discarded; the call only runs the containment check, before anything
            // is probed on disk.
            CombineWithinDir(TEMP_REPORT_FILE_STORING_PATH, guid, "guid");

            DirectoryInfo d = new DirectoryInfo(fullDir);

            if (!d.Exists)
            {
                s_log.Error("Can not find directory '{0}'", fullDir);

                throw new ReportFileContaningDirNotFoundException(fullDir);
            }

            return fullDir;
        }

        /// <summary>
        /// Throws ReportFileNotFoundException when the folder holds no file of the requested type.
        /// </summary>
        public String GetFullReportFileName(String guid, ReportFileType reportType)
        {
            ArgumentHelper.CheckNotNullOrEmpty("guid", guid);

            return this.GetFullReportFilePath(guid) + "\\" + GetReportFileNameWithoutPath(guid, reportType);
        }

        /// <summary>
        /// For example, a found "Report.xlsx" gives "Report".
        /// </summary>
        public String GetReportFileNameWithoutExt(String guid, ReportFileType reportType)
        {
            ArgumentHelper.CheckNotNullOrEmpty("guid", guid);

            return Path.GetFileNameWithoutExtension(GetReportFileNameWithoutPath(guid, reportType));
        }

        /// <summary>
        /// The GUID folder is created before fileName is checked, so a rejected name throws
        /// ArgumentException after the folder already exists.
        /// </summary>
        public String StoreReportFileIntoLocal(Byte[] fileBytes, String fileName)
        {
            ArgumentHelper.CheckNotNullOrEmpty("fileName", fileName);
            ArgumentHelper.CheckNotNull("fileBytes", fileBytes);

            s_log.Debug("store the file into local : '{0}'", fileName);

            String guid = CreateStoringReportFileByGuid();

            String s = CombineWithinDir(TEMP_REPORT_FILE_STORING_PATH + "\\" + guid, fileName, "fileName");            
                     
            MemoryStream d = new MemoryStream(fileBytes);
            // FileMode.Create replaces an existing file of the same name.
            FileStream fs = new FileStream(s, FileMode.Create);
            d.WriteTo(fs);
            d.Close();
            fs.Close();
            fs.Dispose();

            return guid;            
        }


        /// <summary>
        /// The zip is named after the folder's .ice file and written into the same folder, so a
        /// folder without an .ice file throws ReportFileNotFoundException. filterByExt holds
        /// extensions without the dot and matches case-sensitively, so "log" excludes "run.log" but
        /// not "run.LOG"; null excludes nothing extra. The full zip path is returned.
        /// </summary>
        public String ZipICEFileExecutionArtifacts(String guid, List<String> filterByExt)
        {
            ArgumentHelper.CheckNotNullOrEmpty("guid", guid);
            s_log.Debug("Zip the output files");

            String strOutPutDir = this.GetFullReportFilePath(guid);
            String zipFileName = this.GetReportFileNameWithoutExt(guid, ReportFileType.ICE);
            String zipFullFileName = string.Empty;
            FileStream fileStreamOut = null;
            ZipOutputStream zipOutputStream = null;
            List<String> excludedExt = filterByExt;
            if (filterByExt == null)
            {
                excludedExt = new List<string>();
            }
            else
            {
                excludedExt = filterByExt;
            }

            zipFullFileName = strOutPutDir + "\\" + zipFileName + ".zip";

            // A zip left from an earlier run is removed so the new archive starts empty.
            if (File.Exists(zipFullFileName))
            {
                File.Delete(zipFullFileName);
            }
            fileStreamOut = File.Create(zipFullFileName);
     
            zipOutputStream = new ZipOutputStream(fileStreamOut);
            // Level 9 is the strongest deflate compression.
            zipOutputStream.SetLevel(9);

            RecursivelyZipFoldersAndFiles(strOutPutDir, zipOutputStream, string.Empty, zipFullFileName, excludedExt);
            
            // Finish/Close arch file
            zipOutputStream.IsStreamOwner = true;  // Makes the Close also Close the underlying stream
            zipOutputStream.Close();

            return zipFullFileName;
        }

        /// <summary>
        /// Call this function to Zip the folders and files from InputDirectory recursively
        /// </summary>
        /// <param name="fullDirectoryName">Input directory full path name</param>
        /// <param name="zipStream">Zip stream object (After execution, the caller should call zip.Close();)</param>
        /// <param name="pathInZip">Pass String.Empty, Recursion function internal use only.</param>
        /// <param name="ZipFullFileName">The full name of the target zip file.</param>
        /// <param name="filterByExt">The file extentions which is not permitted.</param>
        private void RecursivelyZipFoldersAndFiles(String fullDirectoryName, ZipOutputStream zipStream, String pathInZip, String ZipFullFileName, List<String> filterByExt)
        {

            // Zip all files in current directory
            String[] files = null;
            String[] subDirs = null;

            // Files are added before subfolders are walked.
            files = Directory.GetFiles(fullDirectoryName);
            
            String thisEntryName = String.Empty;
            
            foreach (String fileName in files)
            {
                thisEntryName = String.Empty;
                ZipEntry zipFile = null;
                String ext = Path.GetExtension(fileName);
                // Skips .ice files in any letter case, the target zip itself compared by full
                // path, and filtered extensions; files without an extension bypass the filter
                // test.
                if (!ext.ToUpper().Equals("." + ReportFileType.ICE.ToString()) && !Path.GetFullPath(fileName).Equals(Path.GetFullPath(ZipFullFileName)) && !(ext.Length > 0 && filterByExt.Contains(ext.Substring(1))))
                {
                    if (pathInZip.Equals(String.Empty))
                    {
                        thisEntryName = Path.GetFileName(fileName);
                    }
                    else
                    {
                        // pathInZip already ends with a backslash, giving entry names such as
                        // "logs\run.txt".
                        thisEntryName = pathInZip + Path.GetFileName(fileName);
                    }

                    zipFile = new ZipEntry(thisEntryName);
                    // The entry is stamped with the time of zipping, not with the file's own time.
                    zipFile.DateTime = System.DateTime.Now;
                    zipStream.PutNextEntry(zipFile);

                    // A 4096-byte buffer is used to copy each file into the entry.
                    Byte[] fileContent = new byte[4096];
                    using (FileStream fileReadInStream = File.OpenRead(fileName))
                    {
                        StreamUtils.Copy(fileReadInStream, zipStream, fileContent);
                    }
                    zipStream.CloseEntry();
                }
            }

            // Empty subfolders add no entry because only files create entries.
            subDirs = Directory.GetDirectories(fullDirectoryName);
            foreach (String subDir in subDirs)
            {
                // For example, a top-level subfolder "out" gets the prefix "out\", and its child
                // "deep" gets "out\deep\".
                RecursivelyZipFoldersAndFiles(subDir, zipStream, pathInZip + new DirectoryInfo(subDir).Name + @"\", ZipFullFileName, filterByExt);
            }

        }

        /// <summary>
        /// Names are uppercase so that "." plus a name equals an upper-cased file extension.
        /// </summary>
        private enum ReportFileExt
        {
            XLS,
            ICE,
            XLSX
        }

        /// <summary>
        /// Only the top level of the folder is searched, and the first match in the listing order
        /// wins; with both an .xls and an .xlsx present, either one may be returned.
        /// </summary>
        private String GetReportFileNameWithoutPath(String guid, ReportFileType reportType)
        {
            String resultFullReportPath = this.GetFullReportFilePath(guid);

            List<String> exts = new List<String>();

            switch (reportType)
            {
                case ReportFileType.ICE:
                    exts.Add("." + ReportFileExt.ICE.ToString());               
                    break;
                case ReportFileType.XL:
                    exts.Add("." + ReportFileExt.XLS.ToString()); 
                    exts.Add("." + ReportFileExt.XLSX.ToString()); 
                    break;
            }  
            
            FileInfo[] fileArray = (new DirectoryInfo(resultFullReportPath)).GetFiles();

            if( fileArray !=null && fileArray.Length>0)
            {
                foreach(FileInfo info in fileArray)
                {
                    if(exts.Contains(info.Extension.ToUpper()))
                    {
                        return info.Name;
                    }
                }
            }

            s_log.Error("Can not find report file : '{0}'", guid);

            throw new ReportFileNotFoundException();
        }

        /// <summary>
        /// Returns the normalized full path. For example, base "c:\VisionTemp\abc" and name "r.xls"
        /// give "c:\VisionTemp\abc\r.xls". The prefix test ignores case and needs the trailing
        /// separator so that sibling folders do not match.
        /// </summary>
        private static String CombineWithinDir(String baseDir, String name, String paramName)
        {
            String fullBase = Path.GetFullPath(baseDir).TrimEnd(Path.DirectorySeparatorChar) + Path.DirectorySeparatorChar;
            String full = Path.GetFullPath(Path.Combine(fullBase, name));

            if (!full.StartsWith(fullBase, StringComparison.OrdinalIgnoreCase) || full.Length == fullBase.Length)
            {
                s_log.Error("The name '{0}' does not denote an entry inside '{1}'", name, baseDir);
                throw new ArgumentException("The name must denote an entry inside the report directory.", paramName);
            }

            return full;
        }

        /// <summary>
        /// DirectoryInfo.Create also creates the root if it is missing; no check is made for an
        /// existing folder with the same GUID.
        /// </summary>
        private String CreateStoringReportFileByGuid()
        {
            String guid = null;
            DirectoryInfo d = null;
            guid = Guid.NewGuid().ToString();
            d = new DirectoryInfo(TEMP_REPORT_FILE_STORING_PATH + "\\" + guid);
            d.Create();

            return guid;
        }
    }
}
