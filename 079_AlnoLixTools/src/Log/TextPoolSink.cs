/*
 * Writes log entries as text to a set of rotating files in one folder, with writers in different
 * processes taking turns through a byte-range lock on a companion .sync file. Text first passes
 * through a static in-memory cache of at most 50 strings shared by every instance; caching starts
 * from a registry value and is turned off by the unhandled-exception handler and the finalizer.
 * When text is due, WriteToCurrentFile takes the sync lock, rotates through MakeRoom when the
 * current file would grow past its size limit, then appends. DeleteLogFiles removes a name's
 * current and numbered files.
 */
using System;
using System.IO;
using System.Text;
using System.Threading;
using Microsoft.Win32;
using Torvodex.Common.Tools;
using AlnoLix.LogAPI;
using AlnoLix.Tools.Configuration;

namespace AlnoLix.Tools.Log
{
	public class TextPoolSink : ILogSink
	{
        /// <summary>
        /// Current-user registry key read on each construction; its TextProtocolCache value set to
        /// 0 turns the text cache off.
        /// </summary>
        private const string Const_RegistryPath = @"Software\TORVODEX AG\DecisionWare Common Object Store";
        private const string Const_TextProtocolCache = "TextProtocolCache";

		/// <summary>
		/// Extension of the current file Name.txt and of the archives Name_1.txt, Name_2.txt and so
		/// on.
		/// </summary>
		public const string Const_FileExtension = ".txt";
        /// <summary>
        /// Extension of the companion Name.sync file whose first 100 bytes are locked while a
        /// writer appends, so writers in different processes take turns.
        /// </summary>
        public const string Const_SyncFileExtension = ".sync";

        public TextPoolSink(TextFileSink textFileSinkConfig)
		{
            m_refTextFileSinkConfig = textFileSinkConfig;
            // With folder F and name App the three paths are F\App.sync, F\App.txt and
            // F\App_1.txt.
            m_strSyncFilePath = m_refTextFileSinkConfig.FileFolder + Path.DirectorySeparatorChar + m_refTextFileSinkConfig.FileName + Const_SyncFileExtension;
            m_strCurrentFilePath = m_refTextFileSinkConfig.FileFolder + Path.DirectorySeparatorChar + m_refTextFileSinkConfig.FileName + Const_FileExtension;
            m_strFirstArchivePath = m_refTextFileSinkConfig.FileFolder + Path.DirectorySeparatorChar + m_refTextFileSinkConfig.FileName + @"_1.txt";
            // The handler is static, and each constructed sink subscribes it once more to the
            // current AppDomain.
            AppDomain.CurrentDomain.UnhandledException += new UnhandledExceptionEventHandler(UnhandledExceptionHandler);

            try
            {
                // If the key or value is missing, or the value is not an int and the cast throws,
                // the cache setting is left as it was.
                using (RegistryKey refRegistryKey = Registry.CurrentUser.OpenSubKey(Const_RegistryPath, true))
                {
                    if (refRegistryKey != null)
                    {
                        object objValue = refRegistryKey.GetValue(Const_TextProtocolCache);
                        if (objValue != null)
                        {
                            int value = (int)objValue;
                            // Only 0 turns caching off, and because the flag is static it does so
                            // for every sink in the process.
                            if (value == 0)
                            {
                                m_UseTextCache = false;
                            }
                        }
                        refRegistryKey.Close();
                    }
                }
            }
            catch (Exception refException1)
            {
            }
        }

        /// <summary>
        /// Switches caching off, so text written from now on, together with anything already
        /// cached, goes to the file rather than staying in memory.
        /// </summary>
        private static void UnhandledExceptionHandler(object sender, UnhandledExceptionEventArgs e)
        {
            lock (m_TextLock)
            {
                m_UseTextCache = false;
            }

            if (e.ExceptionObject != null)
            {
                LOG.WriteCriticalError((Exception)e.ExceptionObject, "unhandled exception");
            }
            else
            {
                LOG.WriteCriticalError("unhandled exception");
            }

            lock (m_TextLock)
            {
                m_UseTextCache = false;
            }
        }

        /// <summary>
        /// Turns caching off, then, only if Write was called on this instance, appends a shutdown
        /// entry with force set, so cached text is written ahead of it and a held sync lock is
        /// waited for instead of caching.
        /// </summary>
        ~TextPoolSink()
        {
            lock (m_TextLock)
            {
                m_UseTextCache = false;
            }
            if (m_LogUsed)
            {
                LogObject refLogObject = new LogObject(LogRouter.Singleton.MachineName, LogRouter.Singleton.UserName, 100, false, LogLevelType.LogLevelInfo, "protocol shutdown");
                WriteToCurrentFile(refLogObject.ToString(), true);
                refLogObject = null;
            }
        }

        /// <summary>
        /// Writes all cached text as one block with caching switched off, so the first step of
        /// WriteToCurrentFile cannot cache it again, then restores the previous setting; the nested
        /// lock on m_TextLock is allowed because Monitor locks are reentrant.
        /// </summary>
        public bool Flush()
        {
            bool blnResult = true;
            lock (m_TextLock)
            {
                if (m_TextCacheSize > 0)
                {
                    string strText = "";
                    StringBuilder refStringBuilder = new StringBuilder();
                    for (int i = 0; i < m_TextCacheSize; i++)
                    {
                        refStringBuilder.Append(m_TextCache[i]);
                        m_TextCache[i] = null;
                    }
                    refStringBuilder.Append(strText);

                    m_TextCacheSize = 0;
                    bool blnUseCache = m_UseTextCache;
                    m_UseTextCache = false;
                    WriteToCurrentFile(refStringBuilder.ToString(), false);
                    m_UseTextCache = blnUseCache;
                }
                // True when the cache ends empty; false means another process held the sync lock
                // and the text went back into the cache.
                blnResult = m_TextCacheSize == 0;
            }
            return blnResult;
        }

        /// <summary>
        /// Entries are joined without separators and written as one piece; a null element makes
        /// ToString throw and the catch drops the whole batch.
        /// </summary>
        protected void DoWrite(ILogObject[] arrlogObject)
        {
            if (arrlogObject != null)
            {
                try
                {
                    StringBuilder refBuilder = new System.Text.StringBuilder();
                    for (int i = 0; i < arrlogObject.Length; i++)
                    {
                        refBuilder.Append(arrlogObject[i].ToString());
                    }
                    string strText = refBuilder.ToString();
                    WriteToCurrentFile(strText, false);
                }
                catch (Exception refException1)
                {
                }
            }
        }

        protected void DoWrite(ILogObject logObject)
        {
            if (logObject != null)
            {
                try
                {
                    string strText = logObject.ToString();
                    WriteToCurrentFile(strText, false);
                }
                catch (Exception refException1)
                {
                }
            }
        }

        /// <summary>
        /// Ensures the current file exists so GetCurrentFileSize can read its length, since
        /// FileInfo.Length throws for a missing file.
        /// </summary>
        protected void CreateEmptyCurrent()
        {
            if (!File.Exists(m_strCurrentFilePath))
            {
                using (StreamWriter refStreamWriter = File.CreateText(m_strCurrentFilePath))
                    refStreamWriter.Close();
            }
        }

        protected long GetCurrentFileSize()
        {
            FileInfo refFileInfo;
            try
            {
                refFileInfo = new FileInfo(m_strCurrentFilePath);
            }
            catch (Exception refException1)
            {
                throw refException1;
            }
            return refFileInfo.Length;
        }

        /// <summary>
        /// Decides whether text is cached or written now, then writes it under the cross-process
        /// lock; force says what to do when another process holds that lock: false puts the text
        /// back into the cache, true retries and finally writes without the lock.
        /// </summary>
        protected void WriteToCurrentFile(string text, bool force)
        {
            #region Cache

            lock (m_TextLock)
            {
                // E.g. with caching on, calls 1 to 50 only fill slots 0 to 49 and write nothing;
                // call 51 finds 50 entries and writes them all, followed by its own text, as one
                // block.
                if (m_UseTextCache)
                {
                    if (m_TextCacheSize == Const_MaxTextCacheSize)
                    {
                        StringBuilder refStringBuilder = new StringBuilder();
                        for (int i = 0; i < Const_MaxTextCacheSize; i++)
                        {
                            refStringBuilder.Append(m_TextCache[i]);
                            m_TextCache[i] = null;
                        }
                        refStringBuilder.Append(text);

                        m_TextCacheSize = 0;
                        text = refStringBuilder.ToString();
                    }
                    else
                    {
                        m_TextCache[m_TextCacheSize] = text;
                        m_TextCacheSize++;
                        // Null tells the file-writing part below that nothing is due.
                        text = null;
                    }
                }
                else
                {
                    // Cached entries go first, so the file keeps the order in which text arrived.
                    if (m_TextCacheSize > 0)
                    {
                        StringBuilder refStringBuilder = new StringBuilder();
                        for (int i = 0; i < m_TextCacheSize; i++)
                        {
                            refStringBuilder.Append(m_TextCache[i]);
                            m_TextCache[i] = null;
                        }
                        refStringBuilder.Append(text);

                        m_TextCacheSize = 0;
                        text = refStringBuilder.ToString();
                        refStringBuilder = null;
                    }
                }
            }
            #endregion

            #region
            if (text != null)
            {
                try
                {
                    // Opened with shared read and write so several processes can keep it open at
                    // once; only the byte-range lock decides who appends.
                    using (FileStream refSyncStream = new FileStream(m_strSyncFilePath, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.ReadWrite))
                    {                        
                        if (refSyncStream.Length <= 0)
                        {
                            refSyncStream.WriteByte((byte)0);
                        }

                        bool blnLoop = false;
                        bool blnLockSucceeded = false;
                        int retry = 0;
                        // With force, up to 1000 attempts with a random pause of 0 to 99 ms after
                        // each failure, which bounds the wait at roughly 100 seconds.
                        int retryEnd = 1000;
                        do
                        {
                            retry++;
                            try
                            {
                                // Locking
                                refSyncStream.Lock(0, 100);
                                blnLockSucceeded = true;
                                blnLoop = true;
                            }
                            catch (IOException)
                            {
                                // File is locked by other process.
                                if (!force)
                                {
                                    // Add to Cache and write it later
                                    lock (m_TextLock)
                                    {
                                        // A free slot takes the text; with all 50 in use it is
                                        // appended to the last slot, so the count stays within the
                                        // array and the text is kept for a later drain.
                                        if (m_TextCacheSize < Const_MaxTextCacheSize)
                                        {
                                            m_TextCache[m_TextCacheSize] = text;
                                            m_TextCacheSize++;
                                        }
                                        else
                                        {
                                            m_TextCache[m_TextCacheSize - 1] += text;
                                        }
                                    }
                                    blnLoop = true;
                                }
                                else
                                {
                                    blnLoop = false;
                                    Thread.Sleep(new System.Random().Next(100));
                                }
                            }
                        }
                        while (!blnLoop && retry < retryEnd);

                        // locked, now write
                        if (blnLockSucceeded)
                        {
                            // Rotation and append happen while the lock is held, so other writers
                            // using the same sync file cannot lock it meanwhile.
                            WriteToCurrentFile(text);

                            // and unlock
                            try
                            {
                                refSyncStream.Unlock(0, 100);
                            }
                            catch (Exception refException1)
                            {
                            }
                        }
                        else if (force && (retry >= retryEnd))
                        {
                            // Reached after 1000 failed forced attempts: the text is written
                            // without the lock.
                            try
                            {
                                WriteToCurrentFile(text);
                            }
                            catch
                            { }
                        }
                    }
                }
                catch (Exception refException)
                {
                    string msg = refException.Message;
                }
            }
            #endregion
        }

        /// <summary>
        /// Appends text to the current file, rotating first when the new size would pass the limit:
        /// with a 1 MB limit, a 1048000 byte file and 1000 characters give 1049000 &gt; 1048576, so
        /// MakeRoom runs.
        /// </summary>
        private void WriteToCurrentFile(string text)
        {
            if (text != null)
            {
                try
                {
                    // MakeRoom moves the current file away, and File.AppendText then creates a new
                    // one.
                    CreateEmptyCurrent();
                    if (GetCurrentFileSize() + text.Length > m_refTextFileSinkConfig.MaximumFileSize * 1024 * 1024)
                    {
                        MakeRoom();
                    }
                    try
                    {
                        using (StreamWriter refStreamWriter = File.AppendText(m_strCurrentFilePath))
                        {
                            try
                            {
                                refStreamWriter.Write(text);
                                refStreamWriter.Flush();
                            }
                            finally
                            {
                                refStreamWriter.Close();
                            }
                        }
                    }
                    catch (Exception refException1)
                    {
                    }
                }
                catch (Exception refException2)
                {
                }
            }
        }

        /// <summary>
        /// Trims the archives when there are more than MaximumFileCount, shifts them down one
        /// number when exactly at the limit, then renames the current file to the next free number.
        /// E.g. limit 3 and a count of 3 from App.txt, App_1.txt and App_2.txt: App_1 is deleted,
        /// App_2 becomes App_1, and App.txt becomes App_2, leaving room for a new App.txt.
        /// </summary>
        protected void MakeRoom()
        {
            if (GetFileCount() > m_refTextFileSinkConfig.MaximumFileCount)
            {
                RemoveFiles();
            }

            if (GetFileCount() == m_refTextFileSinkConfig.MaximumFileCount)
            {
                MoveFiles();
            }

            MoveCurrentToNewFile();
        }

        /// <summary>
        /// Counts files matching Name*.txt: the current file adds one, and an archive Name_N.txt
        /// whose suffix DWConvertion.IsNumeric accepts raises the result to N + 1 when N is at
        /// least the count so far; other names such as Name_old.txt add nothing. E.g. visiting
        /// App.txt, App_1.txt and App_2.txt in that order gives 1, 2, 3.
        /// </summary>
        protected int GetFileCount()
        {
            DirectoryInfo refInfo = new DirectoryInfo(m_refTextFileSinkConfig.FileFolder);
            FileInfo[] refInfos = refInfo.GetFiles(m_refTextFileSinkConfig.FileName + "*" + Const_FileExtension);

            int intResult = 0;
            for (int i = 0; i < refInfos.Length; i++)
            {
                string strFileName = refInfos[i].Name;
                strFileName = Path.GetFileNameWithoutExtension(strFileName);
                if (strFileName == m_refTextFileSinkConfig.FileName)
                {
                    intResult++;
                }
                else
                {
                    if (strFileName.StartsWith(m_refTextFileSinkConfig.FileName + "_"))
                    {
                        string strNumber = strFileName.Substring(m_refTextFileSinkConfig.FileName.Length + 1);
                        if (DWConvertion.IsNumeric(strNumber))
                        {
                            int intNumber = Convert.ToInt32(strNumber);
                            if (intNumber >= intResult)
                            {
                                intResult = intNumber + 1;
                            }
                        }
                    }
                }
            }
            return intResult;
        }

        /// <summary>
        /// Uses the count at this moment as the new number: with App.txt and App_1.txt present it
        /// is 2, so App.txt becomes App_2.txt.
        /// </summary>
        protected void MoveCurrentToNewFile()
        {
            string strNewPathName = m_refTextFileSinkConfig.FileFolder + Path.DirectorySeparatorChar + m_refTextFileSinkConfig.FileName
                                    + "_" + GetFileCount().ToString() + Const_FileExtension;
            File.Move(m_strCurrentFilePath, strNewPathName);
        }
        
        /// <summary>
        /// Keeps the newest MaximumFileCount - 1 archives, renumbered from 1. E.g. current plus
        /// App_1 to App_4 with a limit of 3: firstfile 4, lastfile 2, App_1 and App_2 are deleted,
        /// then App_3 and App_4 become App_1 and App_2.
        /// </summary>
        protected void RemoveFiles()
        {
            int firstfile = GetFileCount() - 1;
            int lastfile = m_refTextFileSinkConfig.MaximumFileCount - 1;
            string template = m_refTextFileSinkConfig.FileFolder + Path.DirectorySeparatorChar + m_refTextFileSinkConfig.FileName + @"_{0}.txt";

            // first remove files that should not exist (deleted versions of the overall number)
            int i;
            for (i = 1; i < firstfile - lastfile + 1; i++)
            {
                string delfile = string.Format(template, i.ToString());
                File.Delete(delfile);
            }
            // then move the rest
            int j = 0;
            for (i = firstfile - lastfile + 1; i <= firstfile; i++)
            {
                j++;
                File.Move(string.Format(template, i.ToString()), string.Format(template, j.ToString()));
            }
        }
        
        /// <summary>
        /// Drops the oldest archive App_1 and moves each of App_2 up to App_(limit - 1) one number
        /// down; with a limit of 2 only the delete is needed, since App_1 is the sole archive.
        /// </summary>
        protected void MoveFiles()
        {
            if (m_refTextFileSinkConfig.MaximumFileCount == 2)
            {
                File.Delete(m_strFirstArchivePath);
                return;
            }

            File.Delete(m_strFirstArchivePath);
            string template = m_refTextFileSinkConfig.FileFolder + Path.DirectorySeparatorChar + m_refTextFileSinkConfig.FileName + @"_{0}.txt";
            int j = 0;
            for (int i = 2; i <= m_refTextFileSinkConfig.MaximumFileCount - 1; i++)
            {
                j = i - 1;
                try
                {
                    // A missing archive makes Move throw; the catch lets the remaining renames
                    // continue.
                    File.Move(string.Format(template, i.ToString()), string.Format(template, j.ToString()));
                }
                catch (Exception refException)
                {
                }
            }
        }

        #region ILogSink Members

        /// <summary>
        /// Marks this instance as used, which makes the finalizer write its shutdown entry.
        /// </summary>
        public void Write(ILogObject logObject)
        {
            try
            {
                m_LogUsed = true;
                DoWrite(logObject);
            }
            catch (Exception refException)
            {
            }
        }

        public void Write(ILogObject[] arrlogObject)
        {
            try
            {
                m_LogUsed = true;
                DoWrite(arrlogObject);
            }
            catch (Exception refException)
            {
            }
        }

        /// <summary>
        /// Byte buffers are ignored by this sink.
        /// </summary>
        public void Write(byte[] arrlogObjectStream)
        {
        }

        public global::AlnoLix.LogAPI.LogType LogType
        {
            get { return global::AlnoLix.LogAPI.LogType.FileProtocol; }
        }
        #endregion

        private TextFileSink m_refTextFileSinkConfig;
        private string m_strSyncFilePath;
        private string m_strCurrentFilePath;
        private string m_strFirstArchivePath;
        private bool m_LogUsed;

        /// <summary>
        /// These fields are static, shared by every TextPoolSink in the process and guarded by
        /// m_TextLock; cached text ends up in the file of the instance whose call drains the cache.
        /// </summary>
        private static bool m_UseTextCache = true;
        private static string[] m_TextCache = new string[Const_MaxTextCacheSize];
        private static int m_TextCacheSize = 0;
        private static readonly object m_TextLock = new object ();
        private const int Const_MaxTextCacheSize = 50;

        /// <summary>
        /// Deletes path\prefix.txt and each path\prefix_N.txt whose N reads back unchanged as an
        /// int, e.g. App_7.txt but not App_07.txt or App_x.txt; a failure on one file does not stop
        /// the rest.
        /// </summary>
        public static void DeleteLogFiles(string path, string prefixname)
        {
            try
            {
                if (Directory.Exists(path) && path.Length > 0)
                {
                    string[] alllogfile = Directory.GetFiles(path, prefixname + "*.txt");
                    for (int i = 0; i < alllogfile.Length; i++)
                    {
                        try
                        {
                            string file = System.IO.Path.GetFileNameWithoutExtension(alllogfile[i]);
                            if (file == prefixname)
                            {
                                File.Delete(alllogfile[i]);
                            }
                            else
                            {
                                string sNumber = file.Substring(prefixname.Length);
                                if (sNumber.StartsWith("_"))
                                {
                                    sNumber = sNumber.Substring(1);
                                    int iNumber = Convert.ToInt32(sNumber);
                                    if (sNumber == iNumber.ToString ())
                                    {
                                        File.Delete(alllogfile[i]);
                                    }
                                }
                            }
                        }
                        catch (Exception refException)
                        {
                        }
                    }
                }
            }
            catch (Exception refException1)
            {
            }
        }
    }
}
