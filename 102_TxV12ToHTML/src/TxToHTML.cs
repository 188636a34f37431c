/*
 * Converts a document that TX Text Control loads in its internal Unicode format into an HTML file,
 * and returns 0 on success or an ERRORS value. Callers set TxFile and HTMLFile, then call
 * doConvert. It checks both paths, hosts a TextControl on a temporary off-screen form, loads the
 * input and saves it as HTML.
 */
using System;
using System.Windows.Forms;
using System.IO;
using TXTextControl;

namespace TxV12ToHTML
{
    /// <summary>
    /// Values start at 1 so that a 0 from doConvert means success. Later members count upward, so
    /// INPUT_NOTFOUND is 2 and OUTPUT_FAILED is 5.
    /// </summary>
    public enum ERRORS
    {
        INPUT_INVALID = 1,
        INPUT_NOTFOUND,
        INPUT_FAILED,
        OUTPUT_INVALID,
        OUTPUT_FAILED
    };

    public class TxToHTML
    {
        private string _txDoc = null;
        private string _htmlDoc = null;

        public TxToHTML()
        {
        }

        public string TxFile
        {
            get { return _txDoc; }
            set { _txDoc = value; }
        }

        public string HTMLFile
        {
            get { return _htmlDoc; }
            set { _htmlDoc = value; }
        }


        /// <summary>
        /// Exceptions from Load and Save are caught and turned into return codes.
        /// </summary>
        public int doConvert()
        {
            int nRetValue = 0;
            frmTxText frmAdHoc = null;
            TextControl tx = null;

            try
            {
                // check input document
                if (_txDoc == null)
                {
                    nRetValue = (int)ERRORS.INPUT_INVALID;
                }

                else if (!File.Exists(_txDoc))
                {
                    nRetValue = (int)ERRORS.INPUT_NOTFOUND;
                }

                // check output filename
                if (_htmlDoc == null || _htmlDoc == "")
                {
                    nRetValue = (int)ERRORS.OUTPUT_INVALID;
                }

                if (nRetValue != 0)
                {
                    return nRetValue;
                }


                frmAdHoc = new frmTxText();
                frmAdHoc.Location = new System.Drawing.Point(-1000, -1000);
                // Manual start position lets the -1000,-1000 location take effect, so the shown
                // form stays off screen.
                frmAdHoc.StartPosition = FormStartPosition.Manual;
                frmAdHoc.ShowInTaskbar = false;
                frmAdHoc.Show();


                // load document into control
                tx = frmAdHoc.GetTextControl();
                try
                {
                    tx.Load(_txDoc, StreamType.InternalUnicodeFormat);
                }
                catch (Exception)
                {
                    nRetValue = (int)ERRORS.INPUT_FAILED;
                    return nRetValue;
                }

                // export in html format
                string sHtmlFile = _htmlDoc;
                FileInfo oHtmlFile = new FileInfo(sHtmlFile);
                SaveSettings sav = new SaveSettings();
                sav.DocumentBasePath = oHtmlFile.DirectoryName;
                sav.CssSaveMode = (CssSaveMode)0x8000;

                // Because the old file is deleted before saving, a failed save leaves no file at
                // this path.
                if (oHtmlFile.Exists)
                {
                    oHtmlFile.Delete();
                }
                // Runs only after a successful load.
                try
                {
                    tx.Save(sHtmlFile, StreamType.HTMLFormat, sav);
                }
                catch (Exception)
                {
                    nRetValue = (int)ERRORS.OUTPUT_FAILED;
                }

            }
            finally
            {
                // This also runs on the early return after a failed load, so the form is still
                // closed and disposed. When validation fails, the form is still null and nothing
                // is closed.
                tx = null;
                if (frmAdHoc != null)
                {
                    frmAdHoc.Close();
                    frmAdHoc.Dispose();
                }
            }
            return nRetValue;

        }
    }
}
