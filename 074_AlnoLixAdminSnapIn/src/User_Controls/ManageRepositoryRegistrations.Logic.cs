/*
 * Builds and drives a tree-style list of repository registrations with a toolbar. Each
 * registration becomes one row whose cells are text computed from the registration. Edits made
 * through a row's buttons, the tenant cell or the toolbar are written back to the registration and
 * persisted with _configuration.Save(). _configuration.HasAdministrationAccess decides which cells
 * are editable, which toolbar buttons are enabled, and whether tenant and applications show real
 * values or a not-available placeholder. InitializeListView and InitializeToolbar need no
 * configuration, but reading rows and every toolbar action need _configuration and
 * _manageRegistrationsNode to have been set by LoadRepositories.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Dorveren.BI.Repository.Sso;
using Torvodex.Common.Controls;
using Torvodex.Common.Resources;
using Torvodex.Common.Tools;
using Torvodex.Common.Tools.Authentication;
using AlnoLix.Admin.SnapIn.Forms;
using AlnoLix.Controls;
using AlnoLix.Resource;
using AlnoLix.Tools;
using AlnoLix.Tools.Configuration;
using Torvodex.ListControls;

namespace AlnoLix.Admin.SnapIn.User_Controls
{
    public partial class ManageRepositoryRegistrations
    {
        #region Private variables

        /// <summary>
        /// Passed to Assert.Fail when ReadApplications is called with a null registration while
        /// administration access is on.
        /// </summary>
        private const string AssertMessageNoRegistration = "Node doesnt contain RepositoryRegistration.";
        /// <summary>
        /// Passed as the column count when the ListDocTree is created; it equals the four text
        /// cells and four column modes that ListViewAddRegistration gives each row beside the node
        /// name.
        /// </summary>
        private const int ColumnsCount = 4;
        /// <summary>
        /// Add and delete start disabled and are switched by RefreshControlsState; edit and refresh
        /// are enabled from creation.
        /// </summary>
        private ToolBarButton _addButton;
        private ToolBarButton _deleteButton;
        private ToolBarButton _editButton;
        private ToolBarButton _refreshButton;
        /// <summary>
        /// The view only displays; rows are added to and removed from _listDocRegistrations, which
        /// the view was built on.
        /// </summary>
        private ListViewTree _listViewRegistrations;
        private ListDocTree _listDocRegistrations;
        /// <summary>
        /// Set by LoadRepositories; supplies the registrations and the access flag, and every edit
        /// persists through its Save.
        /// </summary>
        private IRepositoryConfiguration _configuration;
        /// <summary>
        /// Set by LoadRepositories; used to create registrations, reload this configuration and
        /// reload the common object stores after a delete.
        /// </summary>
        private ManageRegistrationsNode _manageRegistrationsNode;

        #endregion

        #region Private methods

        /// <summary>
        /// Adds one row under the root. The registration is stored as the node's UserData, and
        /// every event handler and UpdateColumn recover it from there.
        /// </summary>
        private void ListViewAddRegistration(IRepositoryRegistration registration)
        {
            // A null registration adds no row, so a null returned by AddRegistration is ignored.
            // With administration access, the tenant cell is Edit (handled by ListViewItemEdited),
            // applications and default are Button (handled by ListViewButtonClick), and
            // authentications gets default(ColumnType). Without access, all four cells are labels.
            if (registration != null)
            {
                // Define the columns by the admin rights
                ColumnType[] mode = _configuration.HasAdministrationAccess
                                        ? new[] { ColumnType.Edit, ColumnType.Button, default(ColumnType), ColumnType.Button }
                                        : new[] { ColumnType.Label, ColumnType.Label, ColumnType.Label, ColumnType.Label };
               
                // Define the default text by columns
                string[] textColumn = { ReadTenant(registration),
                                        ReadApplications(registration),
                                        ReadAuthenticationSystems(registration),
                                        ReadDefaultSettings(registration)};
              
                // Create the new row to list registrations
                ITreeNodeExt2 node = _listDocRegistrations.RootNode.AddChild(registration.Name, textColumn, mode, false, 0, registration);
                // Both icons are set to the same image, so highlighting a row does not change its
                // icon.
                node.StandardIcon = (int)Images.User;
                node.HighlightIcon = (int)Images.User;
            }
        }

        /// <summary>
        /// Recomputes a single cell after a dialog has changed the registration. Name has no case
        /// and is never rewritten here. Tenant writes registration.Tenant directly rather than
        /// going through ReadTenant, so neither the empty-string substitution nor the not-available
        /// placeholder applies. Any exception raised while reading is reported through
        /// Messages.Error instead of propagating.
        /// </summary>
        private void UpdateColumn(ITreeNodeExt2 node, AttributeColumn column)
        {
            // The "as" cast gives null when UserData does not hold a registration.
            IRepositoryRegistration registration = node.UserData as IRepositoryRegistration;

            try
            {
                switch (column)
                {
                    case AttributeColumn.Tenant:
                        node.SetColumnText((int)AttributeColumn.Tenant, registration.Tenant);
                        break;
                    case AttributeColumn.Applications:
                        node.SetColumnText((int)AttributeColumn.Applications, ReadApplications(registration));
                        break;
                    case AttributeColumn.Authentications:
                        node.SetColumnText((int)AttributeColumn.Authentications, ReadAuthenticationSystems(registration));
                        break;
                    case AttributeColumn.Default:
                        node.SetColumnText((int)AttributeColumn.Default, ReadDefaultSettings(registration));
                        break;
                }
            }
            catch (Exception Exception)
            {
                SnapinEnvironment.Singleton.Messages.Error(Strings_Snapin.Error_ReadingRegistrationAttributes.RFormat(registration.Name), Exception);
            }
        }

        /// <summary>
        /// Creates the document and view pair, docks the view into _panelRegistrations, defines the
        /// Name column plus four added columns with IDs 1 to 4, sorts by Name, and hooks the button
        /// and edit events. The finally block restores the cursor even if setup throws partway.
        /// </summary>
        private void InitializeListView()
        {
            try
            {
                // Change the cursor to wait 
                DWFormsUtilities.SetClientBusy();

                _listDocRegistrations = new ListDocTree(DocDataMode.Citation, ColumnsCount);
                _listViewRegistrations = new ListViewTree(_listDocRegistrations);
                _listViewRegistrations.Dock = DockStyle.Fill;
                // Dock Fill makes the list track the anchored panel's size.
                _panelRegistrations.Controls.Add(_listViewRegistrations);

                // Disable caption
                _listViewRegistrations.Caption = false;

                // Icons and columns headers styles
                _listViewRegistrations.HelpIcons = false;
                _listViewRegistrations.UseStandardHelpIcons = true;
                _listViewRegistrations.Appearance = XPStyle.Standard;                
                _listViewRegistrations.BorderColor = SystemColors.MenuText;
                _listViewRegistrations.BorderStyle = BorderStyle.Fixed3D;
                _listViewRegistrations.BackColor = SystemColors.Window;
                _listViewRegistrations.Header = true;
                _listViewRegistrations.SelectionMode = SelectionMode.One;
                _listViewRegistrations.FitLastColumn = true;
                _listViewRegistrations.FullRowSelect = false;
                _listViewRegistrations.AllowSubColumns = true;
                _listViewRegistrations.InitialIndent = 0;
                _listViewRegistrations.TreeLinesForRootItem = false;
                _listViewRegistrations.ShowNodeIcon = true;
                _listViewRegistrations.IconImageList = ImageManager.Singleton.ImageList;

                _listDocRegistrations.AllowSubControls = true;
                _listDocRegistrations.AllowColumnEdit = true;

                // Column Name
                IColumnNode column = _listViewRegistrations.RootColumn[(int)AttributeColumn.Name];
                column.HeaderText = Strings_Snapin.Label_Repository;
                // Name, applications, authentications and default are 200 pixels wide; tenant is
                // 100.
                column.Width = 200;
                column.IsSortable = true;
                column.IsSizable = true;

                // Column Tenant
                column = _listViewRegistrations.RootColumn.AddColumn((int)AttributeColumn.Tenant, Strings_Snapin.Label_Tenant, 100);
                // Only Name and Tenant can be sorted; the three computed list columns cannot.
                column.IsSortable = true;
                column.IsSizable = true;

                // Column Applications
                column = _listViewRegistrations.RootColumn.AddColumn((int)AttributeColumn.Applications, Strings_Snapin.Label_Applications, 200);
                column.IsSortable = false;
                column.IsSizable = true;

                // Column Authentication
                column = _listViewRegistrations.RootColumn.AddColumn((int)AttributeColumn.Authentications, Strings_Snapin.Label_Authentications, 200);
                column.IsSortable = false;
                column.IsSizable = true;

                // Column Default
                column = _listViewRegistrations.RootColumn.AddColumn((int)AttributeColumn.Default, Strings_Snapin.Label_DefaultRepository, 200);
                column.IsSortable = false;
                column.IsSizable = true;

                // Sort by Name
                _listDocRegistrations.SortColumnID = (int)AttributeColumn.Name;
                // Rows are ordered by Name ascending, whatever the order of
                // _configuration.Registrations.
                _listDocRegistrations.SortingOrder = Torvodex.ListControls.SortOrder.Ascending;

                // To edit the applications and the default settings
                _listViewRegistrations.ButtonSubControlClick += ListViewButtonClick;

                // To edit the Tenant
                _listViewRegistrations.NodeEdited += ListViewItemEdited;
            }
            finally
            {
                // Reset the cursor
                DWFormsUtilities.SetClientReady();
            }
        }

        /// <summary>
        /// Each button's Tag holds a ToolbarButtonAction that ToolbarButtonClick casts back to pick
        /// the action. Buttons are added in the order add, delete, edit, separator, refresh. The
        /// separator has no Tag.
        /// </summary>
        private void InitializeToolbar()
        {
            _toolbar.ButtonClick += ToolbarButtonClick;
            _toolbar.ImageList = ImageManager.Singleton.ImageList;
            _toolbar.AutoSize = true;

            _addButton = new ToolBarButton();
            _addButton.ImageIndex = (int)Images.NewRepository;
            _addButton.ToolTipText = Strings_Snapin.MenuText_AddRepositoryRegistration;
            // Must be a ToolbarButtonAction value, because the click handler unboxes Tag directly
            // to that enum.
            _addButton.Tag = ToolbarButtonAction.Add;
            _addButton.Enabled = false;

            _deleteButton = new ToolBarButton();
            _deleteButton.ImageIndex = (int)Images.EliminateUser;
            _deleteButton.ToolTipText = Strings_Snapin.MenuText_RemoveRepositoryRegistration;
            _deleteButton.Tag = ToolbarButtonAction.Delete;
            _deleteButton.Enabled = false;

            _editButton = new ToolBarButton();
            _editButton.ImageIndex = (int)Images.Edit;
            _editButton.ToolTipText = Strings_Snapin.MenuText_EditRepositoryRegistration;
            _editButton.Tag = ToolbarButtonAction.Edit;
            _editButton.Enabled = true;

            _refreshButton = new ToolBarButton();
            _refreshButton.ImageIndex = (int)Images.Refresh;
            _refreshButton.ToolTipText = Strings_Snapin.MenuText_Refresh;
            _refreshButton.Tag = ToolbarButtonAction.Refresh;
            _refreshButton.Enabled = true;

            ToolBarButton separator = new ToolBarButton();
            separator.Style = ToolBarButtonStyle.Separator;

            _toolbar.Buttons.Add(_addButton);
            _toolbar.Buttons.Add(_deleteButton);
            _toolbar.Buttons.Add(_editButton);
            _toolbar.Buttons.Add(separator);
            _toolbar.Buttons.Add(_refreshButton);
        }

        /// <summary>
        /// Only add and delete depend on administration access; edit and refresh keep the state
        /// InitializeToolbar gave them.
        /// </summary>
        private void RefreshControlsState()
        {
            // If the configuration doesnt have access to administration
            // the buttons should not be enabled
            if (_configuration.HasAdministrationAccess)
            {
                _addButton.Enabled = true;
                _deleteButton.Enabled = true;
            }
            else
            {
                _addButton.Enabled = false;
                _deleteButton.Enabled = false;
            }
        }

        /// <summary>
        /// Maps each authentication ID to a provider. All IDs whose provider is Configured collapse
        /// into a single Custom label. Other providers contribute their name, and empty names are
        /// dropped. The list is sorted and joined with commas and no spaces. Example: names "Beta"
        /// and "Alpha" plus two configured IDs, with a Custom label of "Custom", give
        /// "Alpha,Beta,Custom". No IDs give an empty string.
        /// </summary>
        private string ReadAuthenticationSystems(IRepositoryRegistration registration)
        {
            bool customProvider = false;
            List<string> authenticationNames = new List<string>();

            foreach (Guid id in registration.AuthenticationSystems)
            {
                SsoDefinition.Provider provider = SsoDefinition.GetProvider(id);
                
                if (provider == SsoDefinition.Provider.Configured)
                {
                    customProvider = true;
                }
                else
                {
                    string label = SsoDefinition.GetProviderName(provider);
                    if (!string.IsNullOrEmpty(label)) authenticationNames.Add(label);
                }
            }

            // Added after the loop, so Custom appears once however many configured IDs there are,
            // and it is sorted together with the other names.
            if (customProvider) authenticationNames.Add(Strings_Snapin.Label_Custom);

            authenticationNames.Sort();

            return string.Join(",", authenticationNames);
        }

        /// <summary>
        /// With access, a null tenant becomes an empty cell. Without access, the cell shows the
        /// not-available label in angle brackets.
        /// </summary>
        private string ReadTenant(IRepositoryRegistration registration)
        {
            if (_configuration.HasAdministrationAccess) return registration.Tenant ?? string.Empty;
            else return string.Format("<{0}>", Strings_Snapin.Label_NotAvailable);
        }

        private string ReadApplications(IRepositoryRegistration registration)
        {
            // The access check comes before the null check, so a null registration reaches
            // Assert.Fail only when administration access is on.
            if (!_configuration.HasAdministrationAccess) return string.Format("<{0}>", Strings_Snapin.Label_NotAvailable);

            if (registration != null)
            {
                // Compares counts only. When the registration holds at least as many applications
                // as DorverenBiApplications lists, the cell shows the All label in angle brackets
                // instead of names.
                if (registration.Applications.Count >= DorverenBiApplications.Applications.Count())
                {
                    return string.Format("<{0}>", Strings_Snapin.Label_All);
                }
                else
                {
                    // Names are sorted and joined with commas. For example, "Reports" and
                    // "Analysis" give "Analysis,Reports".
                    IEnumerable<string> appNames = registration.Applications.OrderBy(a => a.Name).Select(a => a.Name);
                    return string.Join(",", appNames);
                }
            }
            else
            {
                // If Assert.Fail returns, the cell is left empty.
                Assert.Fail(AssertMessageNoRegistration);
                return string.Empty;
            }
        }

        /// <summary>
        /// Produces the Yes/No text from the Cap_Yes or Cap_No resource. For a default registration
        /// it appends "(project/catalog)". Example: a default registration with DefaultProject
        /// equal to Guid.Empty and a catalog named Sales gives "Yes (All projects/Sales)", assuming
        /// those resource texts.
        /// </summary>
        private string ReadDefaultSettings(IRepositoryRegistration registration)
        {
            string defaultString = registration.IsDefault ? StringResource.Singleton.GetString("Cap_Yes") : StringResource.Singleton.GetString("Cap_No");

            if (registration.IsDefault)
            {
                // Guid.Empty means no specific project or catalog, so the stored name is ignored
                // and the all-projects or all-catalogs label is shown instead.
                string projectName = (registration.DefaultProject == Guid.Empty) ? Strings_Snapin_Forms.Label_AllProjects : registration.DefaultProjectName;
                string catalogName = (registration.DefaultReportCatalog == Guid.Empty) ? Strings_Snapin_Forms.Label_AllCatalogs : registration.DefaultReportCatalogName;
                return string.Format("{0} ({1}/{2})", defaultString, projectName, catalogName);
            }

            return defaultString;
        }
                
        // Edits a registration in a repository.
        private void EditRegistration(IRepositoryRegistration registration)
        {
            // Get repository connection
            RepositoryConnection connection = new RepositoryConnection(registration, Guid.Empty, string.Empty, string.Empty);

            // Get authentication credentials
            AuthenticationRegistryManager authenticationManager = new AuthenticationRegistryManager();
            // The stored credentials are copied onto a connection built with an empty Guid and
            // empty strings, and the registration form then opens in Edit mode. This method does
            // not recompute any cell of the row.
            AuthenticationCredentials authenticationCredentials = authenticationManager.GetAuthenticationCredentials(registration);

            connection.UserName = authenticationCredentials.UserName;
            connection.Password = authenticationCredentials.Password;
            connection.SsoProviderID = authenticationCredentials.SsoProviderType;
            connection.SavePassword = authenticationCredentials.SavePassword;

            frmCosRegistration frmRegistration = new frmCosRegistration(FormMode.Edit, connection);
            frmRegistration.ShowDialog();         
        }

        // Deletes a registration from the collection.
        private bool DeleteRegistration(string registrationName)
        {
            // Nothing changes unless the user answers Yes. If Save throws after Remove succeeded,
            // the entry is already gone from the in-memory collection but false is returned, so
            // the caller keeps the row.
            if (SnapinEnvironment.Singleton.Messages.Question(Strings_Snapin.Question_DeleteRepository.RFormat(registrationName)) == QuestionResult.Yes)
            {
                try
                {
                    // Change the cursor to the wait cursor
                    DWFormsUtilities.SetClientBusy();

                    _configuration.Registrations.Remove(registrationName);
                    _configuration.Save();

                    return true;
                }
                catch (Exception Exception)
                {
                    SnapinEnvironment.Singleton.Messages.Error(Strings_Snapin.Error_DeleteRegistration.RFormat(registrationName), Exception);
                }
                finally 
                {
                    // Reset the cursor to the default for all controls.
                    DWFormsUtilities.SetClientReady();
                }
            }

            return false;
        }

        // Creates a new registration
        private IRepositoryRegistration AddRegistration()
        {
            // The common object stores node creates the registration from this configuration;
            // ListViewAddRegistration then adds a row for the result.
            return _manageRegistrationsNode.RootNode.CommonObjectStoresNode.CreateCommonObjectStoreRegistration(_configuration, false);
        }

        // Edits the repository's default project selection
        private void EditRegistrationDefault(IRepositoryRegistration registration)
        {
            // The five default fields are copied and saved only when the dialog returns OK. They
            // are assigned before Save, so if Save fails they remain changed in memory and the
            // caller's UpdateColumn still shows them.
            RepositoryDefaultProjectForm frmDefault = new RepositoryDefaultProjectForm(registration);

            if (frmDefault.ShowDialog() == DialogResult.OK)
            {
                // Update the selections
                try
                {
                    // Change the cursor to wait 
                    DWFormsUtilities.SetClientBusy();

                    registration.IsDefault = frmDefault.UseAsDefault;
                    registration.DefaultProject = frmDefault.SelectedProject;
                    registration.DefaultProjectName = frmDefault.SelectedProjectName;
                    registration.DefaultReportCatalog = frmDefault.SelectedCatalog;
                    registration.DefaultReportCatalogName = frmDefault.SelectedCatalogName;

                    _configuration.Save();
                }
                catch (Exception Exception)
                {
                    SnapinEnvironment.Singleton.Messages.Error(Strings_Snapin.Error_EditRegistrationDefault.RFormat(registration.Name), Exception);
                }
                finally
                {
                    DWFormsUtilities.SetClientReady();
                }
            }
        }

        private void EditRegistrationApplications(IRepositoryRegistration registration)
        {
            // The dialog receives the current list. On OK the list is cleared and refilled with
            // the selection, then saved; a failed Save leaves the new list in memory.
            ApplicationsListForm frmApps = new ApplicationsListForm(registration.Applications, registration.Name);

            // Update the application
            if (frmApps.ShowDialog() == DialogResult.OK)
            {
                try
                {
                    // Change the cursor to wait 
                    DWFormsUtilities.SetClientBusy();

                    registration.Applications.Clear();
                    registration.Applications.AddRange(frmApps.SelectedApplications);

                    _configuration.Save();
                }
                catch (Exception Exception)
                {
                    SnapinEnvironment.Singleton.Messages.Error(Strings_Snapin.Error_EditRegistrationApplications.RFormat(registration.Name), Exception);
                }
                finally
                {
                    DWFormsUtilities.SetClientReady();
                }
            }
        }

        #endregion

        #region Private Event Handlers

        /// <summary>
        /// Values are stored in each toolbar button's Tag.
        /// </summary>
        private enum ToolbarButtonAction
        {
            Add = 0,
            Delete = 1,
            Edit = 2,
            Refresh = 3
        }

        /// <summary>
        /// Add and Refresh act without a selection. Delete and Edit act on the first selected node,
        /// and do nothing when no row is selected. Selection mode One allows at most one selected
        /// row.
        /// </summary>
        private void ToolbarButtonClick(object sender, ToolBarButtonClickEventArgs e)
        {
            // Get the action
            ToolbarButtonAction action = (ToolbarButtonAction)e.Button.Tag;

            // We dont need a selection for the add and refresh action
            if (action == ToolbarButtonAction.Add)
            {
                ListViewAddRegistration(AddRegistration());
            }
            else if (action == ToolbarButtonAction.Refresh)
            {
                RefreshRegistrations(true);
            }
            else
            {
                // GetSelection is called again on the next line, so the selection must not change
                // between the two calls.
                if (_listDocRegistrations.GetSelection().Count > 0)
                {
                    ITreeNodeExt2 node = (ITreeNodeExt2)_listDocRegistrations.GetSelection()[0];
                    IRepositoryRegistration registration = node.UserData as IRepositoryRegistration;

                    switch ((ToolbarButtonAction)e.Button.Tag)
                    {
                        case ToolbarButtonAction.Delete:
                            if (DeleteRegistration(registration.Name))
                            {
                                // The row and the common object stores are reloaded only after
                                // DeleteRegistration reports that the entry was removed and saved.
                                _listDocRegistrations.RemoveNode(node.ID, true);

                                _manageRegistrationsNode.RootNode.CommonObjectStoresNode.ReloadCommonObjectStores();
                            }
                            break;
                        case ToolbarButtonAction.Edit:
                            EditRegistration(registration);
                            break;
                        default:
                            break;
                    }
                }
            }
        }
        
        /// <summary>
        /// Only edits to the tenant column are kept. The new text is read back from the node and
        /// saved at once, and an exception from Save is not caught here.
        /// </summary>
        private void ListViewItemEdited(object sender, ListControlTreeEventArgs e)
        {
            IRepositoryRegistration registration = e.Node.UserData as IRepositoryRegistration;

            if (e.CurrentColumnID == (int)AttributeColumn.Tenant)
            {
                registration.Tenant = ((ITreeNodeExt)e.Node).GetColumnText((int)AttributeColumn.Tenant);
                _configuration.Save();
            }
        }

        /// <summary>
        /// Only the applications and default columns carry buttons. UpdateColumn runs after the
        /// dialog whether or not it was confirmed, so the cell always reflects the registration's
        /// current values.
        /// </summary>
        private void ListViewButtonClick(object sender, ListControlTreeEventArgs e)
        {
            IRepositoryRegistration registration = e.Node.UserData as IRepositoryRegistration;

            if (e.CurrentColumnID == (int)AttributeColumn.Applications)
            {
                EditRegistrationApplications(registration);
                UpdateColumn((ITreeNodeExt2)e.Node, AttributeColumn.Applications);
            }
            else if (e.CurrentColumnID == (int)AttributeColumn.Default)
            {
                EditRegistrationDefault(registration);
                UpdateColumn((ITreeNodeExt2)e.Node, AttributeColumn.Default);
            }
        }

        #endregion
        
        /// <summary>
        /// Attribute Columns
        /// </summary>
        private enum AttributeColumn
        {
            /// <summary>
            /// The values double as column IDs for AddColumn and SetColumnText and as indexes into
            /// Columns. Name 0 is the root column, and 1 to 4 follow the order of the text array in
            /// ListViewAddRegistration, so reordering them would shift cells.
            /// </summary>
            Name = 0,
            Tenant = 1,
            Applications = 2,
            Authentications = 3,
            Default = 4
        }
    }
}
