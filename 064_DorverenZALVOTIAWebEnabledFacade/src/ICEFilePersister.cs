/*
 * Writes an uploaded ICE file's bytes to a new .ice file in a configured folder and returns the
 * GUID that names it. StoreIntoLocal first asks CreateGuidForUniqueFile for a GUID whose file does
 * not yet exist, then copies the bytes through a MemoryStream into a FileStream. Any failure on
 * the way, including the folder being missing, is logged and rethrown as
 * ICEFilePersistenceException.
 */
using System;
using System.Configuration;
using System.IO;
using LansaRio.Common.Util.Error;
using LansaRio.Common.Util.Logging;

namespace Dorveren.ZALVOTIA.WebEnabled.Facade.ICEFile
{
    public class ICEFilePersister
    {
        private static ISSLog s_log = new SSLog(typeof(ICEFilePersister));

        private const String ICE_FILE_EXT = ".ice";

        /// <summary>
        /// The folder (with its trailing separator) for the .ice files; the appSettings key
        /// "ICEFilePersister.StoringPath" points it elsewhere.
        /// </summary>
        private static readonly String ICE_FILE_STORING_PATH = ConfigurationManager.AppSettings["ICEFilePersister.StoringPath"] ?? "c:\\";

        public String StoreIntoLocal(byte[] fileBytes)
        {
            ArgumentHelper.CheckNotNull("fileBytes", fileBytes);

            try
            {
                // The file name is the GUID plus ".ice"; the caller receives only the GUID.
                String guid = CreateGuidForUniqueFile(ICE_FILE_STORING_PATH);

                String s = ICE_FILE_STORING_PATH + guid + ICE_FILE_EXT;

                MemoryStream d = new MemoryStream(fileBytes);
                // FileMode.Create replaces a file that appeared under the same name after the
                // existence check.
                FileStream fs = new FileStream(s, FileMode.Create);
                d.WriteTo(fs);
                d.Close();
                fs.Close();
                fs.Dispose();

                return guid;
            }
            catch (Exception e)
            {
                s_log.Error(e);

                throw new ICEFilePersistenceException(e);
            }
        }

        private String CreateGuidForUniqueFile(String path)        
        {
           
            String guid = null;
            FileInfo file = null;
            // Loops only while a file with the drawn GUID already exists, so it normally runs
            // once.
            do
            {
                guid = Guid.NewGuid().ToString();
                file = new FileInfo(path + guid + ICE_FILE_EXT);
               
            }
            while (file.Exists);

            return guid;
        }

       
    }
}
