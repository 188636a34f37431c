/*
 * Hosts the registrations list. The constructor lays out the designer controls, then builds the
 * list view and toolbar. LoadRepositories later supplies the configuration and navigation node
 * that the rest of the control reads. RefreshRegistrations rebuilds every row from
 * _configuration.Registrations, optionally reloading the configuration first, and then re-applies
 * the toolbar button states.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using AlnoLix.Resource;
using AlnoLix.Tools;
using AlnoLix.Tools.Configuration;
using Torvodex.ListControls;

namespace AlnoLix.Admin.SnapIn.User_Controls
{
    public partial class ManageRepositoryRegistrations : UserControl
    {
        #region Constructors

        public ManageRepositoryRegistrations()
        {
            // Must run first, because InitializeListView adds to _panelRegistrations and
            // InitializeToolbar configures _toolbar.
            InitializeComponent();

            InitializeListView();
            InitializeToolbar();
        }

        #endregion

        #region Public Methods

        public void LoadRepositories(IRepositoryConfiguration configuration, ManageRegistrationsNode manageRegistrationsNode)
        {
            _configuration = configuration;
            _manageRegistrationsNode = manageRegistrationsNode;

            // For these configuration scopes the second column is hidden
            if (_configuration.Type == ConfigurationScope.Web || _configuration.Type == ConfigurationScope.CommonObjectStores)
            {
                // Only visibility changes; each row still carries tenant text.
                _listViewRegistrations.Columns[(int)AttributeColumn.Tenant].Visible = false;
            }

            // The first load shows the configuration as given, without reloading it.
            RefreshRegistrations(false);
        }

        /// <summary>
        /// Refreshes the collection of repositories from the registry.
        /// </summary>
        public void RefreshRegistrations(bool reload)
        {
            // Rows are removed before adding, so a refresh never duplicates them. An exception
            // part way through leaves only the rows added so far, reports the error, and restores
            // the cursor in finally.
            try
            {
                DWFormsUtilities.SetClientBusy();

                // Wipe the clean
                _listDocRegistrations.RemoveAll();

                if (reload)
                {
                    // Passing true, as the Refresh button does, re-reads this configuration
                    // through the root node before the rows are rebuilt.
                    _manageRegistrationsNode.RootNode.RefreshOneRepositoryConfiguration(_configuration);
                }

                // Loads the registrations to the screen
                foreach (IRepositoryRegistration registration in (IEnumerable<IRepositoryRegistration>)_configuration.Registrations)
                {
                    ListViewAddRegistration(registration);
                }

                // Change Enable and Disable the buttons
                RefreshControlsState();
            }
            catch (Exception Exception)
            {
                SnapinEnvironment.Singleton.Messages.Error(Strings_Snapin.Error_ListRegistrations, Exception);
            }
            finally
            {
                DWFormsUtilities.SetClientReady();
            }
        }
        
        #endregion
    }
}
