/*
 * Reads and saves the data-link update settings (a source folder and a force-update flag) through
 * oAgora.Fenteno.System, and passes directory-list requests on to oAgora.Fenteno.Product. The
 * constructor only keeps the references it is given. Callers then use the get and set pair to read
 * and save the settings.
 */
using System;
using System.Drawing;
using System.IO;
using Agora.Engine;
using Agora.Gateway;
using Agora.Utilities;

namespace Agora.Setup
{
    public class DataLink
    {
        private csAgora oAgora;
        private Utilities oUtilities;
        private csLibrary oLibrary;

        public csCulture oCulture;
        public Icon icon;

        /// <summary>
        /// Any exception here is returned as its message in err rather than thrown; if oAgora is
        /// null, reading Culture fails, so oUtilities and oLibrary are never assigned.
        /// </summary>
        internal DataLink(csAgora oAgora, Utilities oUtilities, csLibrary oLibrary, ref string err)
        {
            try
            {

                this.oAgora = oAgora;
                oCulture = oAgora.Culture;
                this.oUtilities = oUtilities;
                this.oLibrary = oLibrary;
            }
            catch (Exception e)
            {
                err = e.Message;
            }

        }

        public void setIcon(Icon i)
        {
            icon = i;
        }

        /// <summary>
        /// err is cleared first so callers can test err != "" for failure. The settings are sent
        /// only when the folder exists, and always with IsValidDirectory true. An empty or missing
        /// path sends nothing and sets err to "Invalid Folder".
        /// </summary>
        public void DataLinkUpdateSettingsSet(string SourceLocation, bool ForceUpdate, ref string err)
        {
            err = "";

            if (Directory.Exists(SourceLocation))
            {
                csDtoSystemDataLinkSettings oSet = new csDtoSystemDataLinkSettings();
                oSet.Directory = SourceLocation;
                oSet.ForceUpdate = ForceUpdate;
                oSet.IsValidDirectory = true;
                oAgora.Fenteno.System.DataLinkUpdateSettingsSet(ref oSet);
            }
            else
                err = "Invalid Folder";
        }

        public void DataLinkUpdateSettingsGet(ref string SourceLocation, ref bool ForceUpdate)
        {
            csDtoSystemDataLinkSettings oList = new csDtoSystemDataLinkSettings();
            // The object returned by the engine replaces the one built on the line above, so only
            // the engine's values reach the caller.
            oList = oAgora.Fenteno.System.DataLinkUpdateSettingsGet();
            SourceLocation = oList.Directory;
            ForceUpdate = oList.ForceUpdate;
        }
        
        /// <summary>
        /// The overloads differ only in whether a web service URL is passed on.
        /// </summary>
        public csDtoProductDirectoryList DirectoryListGet(string[] SearchDirectories, string WebServiceURL)
        {
            return oAgora.Fenteno.Product.DirectoryListGet(SearchDirectories, WebServiceURL);
        }
        
        public csDtoProductDirectoryList DirectoryListGet(string[] SearchDirectories)
        {
            return oAgora.Fenteno.Product.DirectoryListGet(SearchDirectories);
        }
    }
}
