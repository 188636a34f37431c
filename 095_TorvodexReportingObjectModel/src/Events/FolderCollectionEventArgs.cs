/*
 * Event data that carries a folder collection to handlers; the collection is fixed when the
 * internal constructor runs, is kept without a null check, and the property only reads it back.
 */
#region Using Directives

using System;

using Torvodex.Reporting.ObjectModel.Internal;

#endregion

namespace Torvodex.Reporting.ObjectModel.Events
{
    public sealed class FolderCollectionEventArgs : EventArgs
    {
        #region fields

        private IFolderCollection _folders;

        #endregion

        #region constructors

        internal FolderCollectionEventArgs(IFolderCollection folders)
        {
            _folders = folders;
        }

        #endregion

        #region properties

        public IFolderCollection Folders
        {
            get { return _folders; }
        }
        #endregion
    }
}
