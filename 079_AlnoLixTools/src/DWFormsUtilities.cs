/*
 * Keeps a process-wide busy flag for a Windows Forms client: SetClientBusy shows the wait cursor
 * and clears the flag, SetClientReady restores the default cursor and sets it, and ClientReady
 * reports it. Dispose only records that it ran.
 */
using System;
using System.Windows.Forms;

namespace AlnoLix.Tools
{
    public class DWFormsUtilities:IDisposable
    {
        private bool m_bIsDisposed = false;
        public DWFormsUtilities() 
        { 
        }
        #region IDisposable members

        public void Dispose()
        {
            Dispose(true);
            //take yourself off the Finalization queue 
            //to prevent finalization code for this object
            //from executing a second time.
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            if (!this.m_bIsDisposed)
            {
            }
            m_bIsDisposed = true;
        }

        #endregion

        /// <summary>
        /// Static, so all callers share one flag; it starts out ready.
        /// </summary>
        static private bool m_ClientReady = true;
        public static void SetClientBusy()
        {
            Cursor.Current = Cursors.WaitCursor;
            m_ClientReady = false;
        }
        public static void SetClientReady()
        {
            Cursor.Current = Cursors.Default;
            m_ClientReady = true;
        }
        public static bool ClientReady
        {
            get { return m_ClientReady; }
        }       
    }
}
