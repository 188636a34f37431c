/*
 * Default callback used when the OLAP subsystem receives none of the right type. Every setting is
 * zero, false or null, it accepts every alias and list type, and it never raises its settings
 * event. With these values OlapSubSystem skips cache setup and disables the list member limit.
 */
using System;
using System.Collections.Generic;
using AlnoLix.ObjectModel;
using Torvodex.Reporting.DatabaseInterfaces;
using Torvodex.List;

namespace Torvodex.Olap.ObjectModel
{
    internal sealed class OlapSubSystemCallback : IOlapSubSystemCallback
    {
        #region Section of ISubSystemCallback

        /// <summary>
        /// Zero here means SetCallback does not call InitializeCache on the database factory.
        /// </summary>
        public int DatabaseCacheSize
        {
            get { return 0; }
        }

        public int MaximumListMemberCount
        {
            get { return 0; }
        }

        public bool OlapServerDoNotDeleteOnZero
        {
            get { return false; }
        }

        /// <summary>
        /// Null is passed straight into ListExecutorFactory, and the same goes for
        /// DatabaseDriverBridge into DatabaseFactory.
        /// </summary>
        public Torvodex.List.Executor.IListExecutorCallback ListExecutorCallback
        {
            get { return null; }
        }

        public IDatabaseDriverBridge DatabaseDriverBridge
        {
            get { return null; }
        }

        /// <summary>
        /// Accepts every alias type and driver combination, and likewise every list type below.
        /// </summary>
        public bool IsAliasSupported(DatabaseAliasType type, ProviderDriver driver)
        {
            return true;
        }

        public bool IsListSupported(ListType type)
        {
            return true;
        }

        public bool ClientCacheEnabled
        {
            get { return false; }
        }

        public event EventHandler<SettingChangedEventArgs> SettingChanged;
        #endregion
    }
}
