/*
 * Loads and saves a whole serial file as one LsSerialWork, which this object holds between calls.
 * readFile fills it from disk and getData hands it out, while setData must supply it before
 * writeFile. Both file methods report problems through the err string instead of throwing. err is
 * empty on success; otherwise it holds a translated not-found message or the exception text.
 */
using System;
using System.IO;
using Agora.Gateway;

namespace Agora.Setup
{
    [Serializable]
    internal class SerialisationFile
    {
        /// <summary>Header tags to display our format if the bytes are hex dumped.</summary>
        public const string LS_SERIAL_FILE_HEADER_TAG = "RENVEREX-SERIAL-FILE-HEADER";
        public const string LS_SERIAL_DATA_HEADER_TAG = "RENVEREX-SERIAL-DATA-HEADER";

        public enum LS_SERIAL_DATA_HEADER_TYPE : int
        {
            IS_SERIAL_DETAILS = 1,
            IS_EOF = 99
        }


        /// <summary>
        /// Replaced only when a read finishes, so a failed or missing read leaves the previous
        /// value in place.
        /// </summary>
        private LsSerialWork data;       //as used in VB code
        private csCulture oCulture;

        public SerialisationFile( csCulture oCulture)
        {
            this.oCulture = oCulture;
        }

        /*
         please supply a filename that ends  in '.ser' lower cased ,  err is output parameter
         */
        public void readFile(String file, ref String err)
        {
            loadFile(file, ref err);
        }
        /*
         please supply a filename that ends  in '.ser' lower cased ,  err is output parameter
         */
        public void writeFile(String file, ref String err)
        {
            saveFile(file, ref err);
        }

        public void setData(LsSerialWork data)
        {
            this.data = data;
        }
        public LsSerialWork getData()
        {
            return this.data;
        }

        private void loadFile(String file, ref String err)
        {
            err = "";
            BinaryReader br = null;
            FileStream fs = null;
            try
            {
                if (File.Exists(file))
                {
                    // If the file vanishes or is locked after the Exists check, the exception path
                    // below reports it.
                    fs = new FileStream(file, FileMode.Open);
                    br = new BinaryReader(fs);
                    // Assigned only after the whole record has been parsed, so a truncated file
                    // throws before data changes.
                    data = LsSerialWork.readObject(br);
                    br.Close();
                    fs.Close();
                }
                else
                {
                    err = oCulture.TransMes("@NOT_FOUND%", "@FILE", file, "", "");
                }
            }
            catch (Exception ex)
            {
                // The streams are closed here on failure because the Close calls in the try block
                // are skipped once an exception is thrown.
                if (br != null)
                {
                    br.Close();
                }
                if (fs != null)
                {
                    fs.Close();
                }
                err = ex.Message;
            }
        }

        private void saveFile(string file, ref string err)
        {
            err = "";
            BinaryWriter bw = null;
            FileStream fs = null;
            try
            {
                // FileMode.Create truncates an existing file, so a failure partway through leaves
                // a partly written file instead of the old one.
                fs = new FileStream(file, System.IO.FileMode.Create);
                bw = new BinaryWriter(fs);
                // If setData was never called, data is null, so this throws and the message ends
                // up in err.
                LsSerialWork.writeObject(data, bw);
                bw.Close();
                fs.Close();
            }
            catch (Exception ex)
            {
                System.Console.WriteLine(ex.Message);
                System.Console.WriteLine(ex.StackTrace);
                if (bw != null)
                {
                    bw.Close();
                }
                if (fs != null)
                {
                    fs.Close();
                }
                err = ex.Message;
            }
        }

    }
}
