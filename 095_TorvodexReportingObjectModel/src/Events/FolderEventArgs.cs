/*
 * Event data carrying a single folder to handlers; the internal constructor stores the reference
 * as given, with no null check, and the Folder property only returns it.
 */
#region Using Directives

using System;

using Torvodex.Reporting.ObjectModel.Internal;

#endregion

namespace Torvodex.Reporting.ObjectModel.Events
{
    public sealed class FolderEventArgs : EventArgs
    {
        #region fields

        private IFolder _folder;

        #endregion

        #region constructors

        internal FolderEventArgs(IFolder folder)
        {
            _folder = folder;
        }

        #endregion

        #region properties

        public IFolder Folder
        {
            get { return _folder; }
        }
        #endregion
    }
}
