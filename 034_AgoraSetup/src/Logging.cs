/*
 * Wraps the setup module's access to logging entries, holding the engine, utilities, library and
 * culture objects passed in by its creator. refreshLoggingList starts a background load and raises
 * loggingListChanged when the utilities report that the load is complete. Callers then pull the
 * entries with getLoggingList, and ClearAllLoggingDetails deletes the stored entries through the
 * store server.
 */
using System;
using Agora.Gateway;
using Agora.Engine;
using System.Windows.Forms;
using System.Drawing;
using System.Threading;

namespace Agora.Setup
{
    public class Logging
    {
        private csAgora oAgora;
        private Utilities oUtilities;
        private csLibrary oLibrary;
        /// <summary>
        /// Other classes read this directly to translate their captions and messages.
        /// </summary>
        public csCulture oCulture; //made this public as messages are translated by VSet - can not get this to work from Gateway
        public Icon icon;

        /// <summary>
        /// Raised once per finished load; it can arrive off the UI thread, because the load runs on
        /// the thread started in refreshLoggingList, so subscribers must marshal to the UI
        /// themselves.
        /// </summary>
        public event LoggingListEventHandler loggingListChanged;
        public string ModuleTitle = "";

        /// <summary>
        /// Failures while wiring up are returned in err rather than thrown, so callers should check
        /// err after construction.
        /// </summary>
        internal Logging(csAgora oAgora, Utilities oUtilities, csLibrary oLibrary, ref string err)
        {
            try
            {
                this.oAgora = oAgora;
                this.oCulture = oAgora.Culture;
                this.oUtilities = oUtilities;
                this.oLibrary = oLibrary;
                this.ModuleTitle = "Logging Details";
            }
            catch (Exception exp)
            {
                err = exp.Message;
            }
        }

        public void setIcon(Icon i)
        {
            icon = i;
        }

        public void refreshLoggingList(ref string err)
        {
            // The handler is attached before the thread starts so the completion callback cannot
            // be missed; it detaches itself when it runs.
            oUtilities.loggingListLoadComplete += new UtilitiesEventHandler(oUtilities_loggingListLoadComplete);
            ThreadStart t = new ThreadStart(oUtilities.loadLoggingListsAsynch);
            Thread oThread = new Thread(t);
            oThread.Start();
        }
        private void oUtilities_loggingListLoadComplete()
        {
            // Removing the handler here makes each subscription serve exactly one load.
            oUtilities.loggingListLoadComplete -= new UtilitiesEventHandler(oUtilities_loggingListLoadComplete);

            // Loading has finished.
            if (loggingListChanged != null)
                loggingListChanged(this);
        }

        public csDtoStoreServerItem[] getLoggingList(ref string err)
        {
            err = "";
            csDtoStoreServerItem[] array = null;
            array = this.oUtilities.getLoggingList(ref err);
            // Any reported error turns the result into null, so callers must check err before
            // using the array.
            if (err != "")
            { return null; }
            return array;
        }
        public void setLoggingListChanged()
        {
            this.oUtilities.setLoggingListChanged();
        }
        public void ClearAllLoggingDetails(ref string err)
        {
            err = "";
            try
            {
                // Passes the prefix and the wildcard pattern to the store server delete; any
                // exception becomes the err text instead of propagating.
                oAgora.Store.Server.Delete("AGULOG-", "*");
            }
            catch (Exception exp)
            {
                err = exp.Message;
            }
        }

    }
}
