/*
 * Windows Forms dialog that registers a new repository or edits an existing one, with tabs for the
 * primary database connection, the login credentials and the registration options. Construction
 * runs InitializeComponent, adds the controls built in code, localizes captions, hides the culture
 * and remoting rows, then fills the fields either at once or when the saved window state is
 * loaded. Changing the database type or the connection string re-queries the login providers
 * through RefreshLoginControl, and a shared flag keeps those handlers quiet while FillControls
 * loads stored values. The OK button runs ValidateForm and then SaveForm, which tests a connection
 * built from the form, writes the registration to its configuration and stores the login
 * credentials.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using AlnoLix.Tools;
using AlnoLix.SSO;
using AlnoLix.Resource;
using Torvodex.Common.Controls;
using Torvodex.Common.Tools;
using Torvodex.Common.Tools.Authentication;
using AlnoLix.Controls;
using AlnoLix.ProviderODP;
using AlnoLix.Tools.Configuration;

namespace AlnoLix.Admin.SnapIn
{
    /// <summary>
    /// DialogResult becomes OK only after ValidateForm and SaveForm both succeed; callers then read
    /// RepositoryConnection and UserChangedPassword.
    /// </summary>
    public class frmCosRegistration : Form
    {
        private System.Windows.Forms.HelpProvider helpProvider1;
        /// <summary>
        /// Create or Modify, fixed at construction and read throughout to choose between editing a
        /// brand new registration and editing the one held by m_repoConnection.
        /// </summary>
        private FormMode m_enumFormMode;
        //
        // PRIVATE MEMBER VARIABLES
        //
        // CONSTRUCTOR(S)
        //
        public frmCosRegistration(FormMode formModeEnum
            , IRepositoryConfiguration configuration)
        {
            // Passes no connection, so m_repoConnection starts null; the Modify branches read it,
            // so with this overload the mode is expected to be Create.
            Initialize(formModeEnum, null);

            // In simple mode there is no access level combo: SaveForm takes the machine
            // configuration.
            if (configuration != null && m_AccessLevelComboBox != null)
            {
                // Preselects the caller's configuration so SaveForm adds the new registration
                // there, and disables the combo so the user cannot pick another one.
                m_AccessLevelComboBox.SelectedConfiguration = configuration;
                m_AccessLevelComboBox.Enabled = false;
            }
        }
        /// <summary>
        /// Takes an existing connection; in Modify mode its registration supplies the caption, the
        /// access level source, the field values and the login providers.
        /// </summary>
        public frmCosRegistration(FormMode formModeEnum, RepositoryConnection repositoryConnection)
        {
            Initialize(formModeEnum, repositoryConnection);
        }
        //
        // PRIVATE METHODS
        //
        private void Initialize(FormMode formModeEnum, RepositoryConnection repositoryConnection)
        {
            // Both fields are stored before any control setup because InitializeControls, Localize
            // and FillControls read them.
            m_enumFormMode = formModeEnum;
            m_repoConnection = repositoryConnection;

            // Creates the controls every later step touches, so it has to run first.
            InitializeComponent();

            // Must run before Localize, which sets text on the split labels created inside
            // InitializeControls.
            InitializeControls();
            Localize();
            // The hidden rows are still copied into the registration by UpdateWithForm, so their
            // default values are saved too.
            ShowHide();

            // Forces pending paint so the form is drawn before the slower fill work starts.
            Update();

            // When a saved window state exists, filling waits for its LoadStateEvent so the
            // controls are filled after the window is shown; otherwise the controls are filled
            // right here.
            m_PersistWindowsState = new PersistWindowState(this);
            if (m_PersistWindowsState.IsSavedInRegistry == false)
            {
                Update();
                FillControls();
            }
            else
            {
                m_PersistWindowsState.LoadStateEvent += persistWin_LoadStateEvent;
            }
        }

        /// <summary>
        /// Hides and disables the culture, remoting, computer name and port controls;
        /// SetOptionsState and SetRemtingState can later change Enabled on some of them, but
        /// nothing shown makes them visible again.
        /// </summary>
        private void ShowHide()
        {
            lblCulture.Visible = false;
            cboCulture.Visible = false;
            cboCulture.Enabled = false;
            lblRemoting.Visible = false;
            chkRemoting.Visible = false;
            chkRemoting.Enabled = false;
            lblComputerName.Visible = false;
            txtComputerName.Visible = false;
            txtComputerName.Enabled = false;
            lblPortNumber.Visible = false;
            numPortNumber.Visible = false;
            numPortNumber.Enabled = false;
        }
        /// <summary>
        /// Applies mode locks, builds the controls that are created in code, loads the database
        /// type and culture lists, and picks how the access level is chosen.
        /// </summary>
        private void InitializeControls()
        {
            if (m_enumFormMode == FormMode.Modify)
            {
                // can't modify registration name
                txtRepositoryName.Enabled = false;
            }
            // A live connection also locks the description; note FillControls still fills it from
            // the registration.
            if (m_repoConnection != null && m_repoConnection.Connected)
            {
                // can't modify description
                txtDescription.Enabled = false;
            }
            //
            // add controls that need to be added dynamically
            //
            this.slblPrimaryConnection = new SplitLabel
                {
                    Dock = DockStyle.Fill
                };
            this.slblSecondaryConnections = new SplitLabel
                {
                    Dock = DockStyle.Fill
                };
            // Index 0 is SQL Server and index 1 is Oracle; GetPrimaryDatabaseType and
            // SetPrimaryDatabaseTypeCombo both depend on this order.
            cboDatabaseType.Items.Add(Strings.SQLServer);
            cboDatabaseType.Items.Add(Strings.Oracle);
            try
            {
                // This fires cboDatabaseType_SelectedIndexChanged while ctlPrimaryDataLink is
                // still null, and that handler returns early because of it.
                cboDatabaseType.SelectedIndex = 0;
            }
            catch (Exception)
            {
                // don't care, just won't default the value
            }
            this.ctlPrimaryDataLink = new ctlDataLink
                {
                    Dock = DockStyle.Fill
                };
            // Hosting the data link control in its panel lets errProvider attach connection errors
            // to pnlDataLinkControl.
            pnlDataLinkControl.Controls.Add(this.ctlPrimaryDataLink);
            // Every connection string edit re-runs RefreshLoginControl, so login providers always
            // follow the current primary connection.
            this.ctlPrimaryDataLink.ConnectionStringChanged += ctlPrimaryDataLink_ConnectionStringChanged;
            this.ctlPrimaryDataLink.OnHelpEvent += ctlPrimaryDataLink_OnHelpEvent;
            // Length limits come from the environment, so the name and computer name boxes share
            // NameMaxLength.
            this.txtRepositoryName.MaxLength = SnapinEnvironment.Singleton.NameMaxLength;
            this.txtDescription.MaxLength = SnapinEnvironment.Singleton.DescriptionMaxLength;
            this.txtComputerName.MaxLength = SnapinEnvironment.Singleton.NameMaxLength;
            //
            // COMBO BOXES
            //
            this.cboCulture.Items.Add(new NodeItem<System.Globalization.CultureInfo>
                (
                    System.Globalization.CultureInfo.GetCultureInfo("en"),
                    ci => string.Format("{0} ({1})", ci.EnglishName, ci.NativeName))
                );
            // Each item wraps a CultureInfo with a display lambda; for "de" the combo shows its
            // English and native names, such as "German (Deutsch)".
            this.cboCulture.Items.Add(new NodeItem<System.Globalization.CultureInfo>
                (
                    System.Globalization.CultureInfo.GetCultureInfo("de"),
                    ci => string.Format("{0} ({1})", ci.EnglishName, ci.NativeName))
                );
            this.cboCulture.Items.Add(new NodeItem<System.Globalization.CultureInfo>
                (
                    System.Globalization.CultureInfo.GetCultureInfo("fr"),
                    ci => string.Format("{0} ({1})", ci.EnglishName, ci.NativeName))
                );
            this.cboCulture.Items.Add(new NodeItem<System.Globalization.CultureInfo>
                (
                    System.Globalization.CultureInfo.GetCultureInfo("es"),
                    ci => string.Format("{0} ({1})", ci.EnglishName, ci.NativeName))
                );
            this.cboCulture.Items.Add(new NodeItem<System.Globalization.CultureInfo>
                (
                    System.Globalization.CultureInfo.GetCultureInfo("pt-BR"),
                    ci => string.Format("{0} ({1})", ci.EnglishName, ci.NativeName))
                );
            this.cboCulture.Items.Add(new NodeItem<System.Globalization.CultureInfo>
                (
                    System.Globalization.CultureInfo.GetCultureInfo("it"),
                    ci => string.Format("{0} ({1})", ci.EnglishName, ci.NativeName))
                );
            this.cboCulture.Items.Add(new NodeItem<System.Globalization.CultureInfo>
                (
                    System.Globalization.CultureInfo.GetCultureInfo("nl"),
                    ci => string.Format("{0} ({1})", ci.EnglishName, ci.NativeName))
                );
            this.cboCulture.Items.Add(new NodeItem<System.Globalization.CultureInfo>
                (
                    System.Globalization.CultureInfo.GetCultureInfo("cs"),
                    ci => string.Format("{0} ({1})", ci.EnglishName, ci.NativeName))
                );
            this.cboCulture.Items.Add(new NodeItem<System.Globalization.CultureInfo>
                (
                    System.Globalization.CultureInfo.GetCultureInfo("ja"),
                    ci => string.Format("{0} ({1})", ci.EnglishName, ci.NativeName))
                );
            this.cboCulture.Items.Add(new NodeItem<System.Globalization.CultureInfo>
                (
                    System.Globalization.CultureInfo.GetCultureInfo("zh-CHS"),
                    ci => string.Format("{0} ({1})", ci.EnglishName, ci.NativeName))
                );
            // Defaults to the first entry, English; UpdateWithForm casts SelectedItem and relies
            // on a selection existing.
            this.cboCulture.SelectedIndex = 0;
            //
            // AccessLevelComboBox
            //
            if (m_enumFormMode == FormMode.Modify)
            {
                // In Modify the choices come from the registration's parent configuration and the
                // combo is disabled, because an existing registration is saved back through that
                // parent.
                m_AccessLevelComboBox = new AccessLevelComboBox(m_repoConnection.CommonObjectStore.Parent)
                    {
                        Enabled = false
                    };
                this.plnAccessLevel.Controls.Add(m_AccessLevelComboBox);
            }
            else if (SnapinEnvironment.Singleton.SimpleMode == false)
            {
                // Create mode outside simple mode lets the user choose; SaveForm adds the
                // registration to the selected configuration.
                m_AccessLevelComboBox = new AccessLevelComboBox(DWCoreConfiguration.Singleton.MachineConfiguration);
                this.plnAccessLevel.Controls.Add(m_AccessLevelComboBox);

            }
            else
            {
                // Simple mode leaves m_AccessLevelComboBox null, which SaveForm treats as "use the
                // machine configuration".
                lblAccessLevel.Visible = false;
            }
            //
            // Login control
            //
            InitializeLoginControl();
            
        }
        /// <summary>
        /// Loads stored values in Modify mode or empty defaults in Create mode, then recomputes
        /// which connection, option and remoting controls are enabled.
        /// </summary>
        private void FillControls()
        {
            if (m_enumFormMode == FormMode.Modify)
            {
                // Clearing the flag stops the next line from firing
                // cboDatabaseType_SelectedIndexChanged, which would reset the data link to an
                // empty string, and makes SetRemtingState skip while values load.
                m_blnAllowControlStateChangedEvent = false;
                SetPrimaryDatabaseTypeCombo(m_repoConnection.DatabaseProviderType);
                // The stored connection string is loaded only after the type combo is set, so the
                // data link matches the provider.
                this.ctlPrimaryDataLink.InitializeDataLinks(
                    m_repoConnection.DatabaseProviderType
                    , m_repoConnection.ConnectionString);

                // Runs with the loaded connection string, so the login control lists the providers
                // of the existing repository.
                RefreshLoginControl();

                //
                // registration tab
                //
                this.txtRepositoryName.Text = m_repoConnection.CommonObjectStore.Name;
                this.txtDescription.Text = m_repoConnection.CommonObjectStore.Description;
                //
                // options tag
                //
                var selectNodeItem = cboCulture.Items
                                             .Cast<NodeItem<System.Globalization.CultureInfo>>()
                                             .First(item => item.Value == m_repoConnection.CommonObjectStore.Culture);
                // The stored culture must be one of the ten listed entries; First throws when no
                // item matches.
                cboCulture.SelectedItem = selectNodeItem;
                this.chkRemoting.Checked = m_repoConnection.CommonObjectStore.UseRemoting;
                this.txtComputerName.Text = m_repoConnection.CommonObjectStore.ComputerName;
                // NumericUpDown rejects values below Minimum, which is 1, so a stored port of 0
                // shows as 1; a stored 8080 shows as 8080.
                if (m_repoConnection.CommonObjectStore.PortNumber == 0)
                {
                    this.numPortNumber.Value = (int)this.numPortNumber.Minimum;
                }
                else
                {
                    this.numPortNumber.Value = m_repoConnection.CommonObjectStore.PortNumber;
                }
                // Re-enabled before the state methods below so SetRemtingState does its work.
                m_blnAllowControlStateChangedEvent = true;
            }
            else
            {
                // Create mode starts from the default type and an empty string, so
                // RefreshLoginControl then marks the primary connection as missing.
                this.ctlPrimaryDataLink.InitializeDataLinks(GetPrimaryDatabaseType(), string.Empty);
                RefreshLoginControl();
            }
            // SetOptionsState already calls SetRemtingState, so the remoting state is computed
            // twice; both calls yield the same result.
            SetConnectionsState();
            SetOptionsState();
            SetRemtingState();
        }
        private void InitializeLoginControl()
        {
            m_ctlLogin = new COSLoginControl(SnapinEnvironment.Singleton.RegistryAppName)
            {
                Width = pnlLoginControl.Width,
                Anchor = (AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right),
                TabIndex = 0
            };
            pnlLoginControl.Height = m_ctlLogin.Height;
            pnlLoginControl.Controls.Add(m_ctlLogin);
        }
        /// <summary>
        /// Rebuilds the login control's provider list from the current primary connection string,
        /// reporting any problem as an error icon on pnlDataLinkControl.
        /// </summary>
        private void RefreshLoginControl()
        {
            // Clearing first means a stale error disappears once a valid connection string is
            // entered.
            errProvider.SetError(pnlDataLinkControl, string.Empty);
            if (string.IsNullOrEmpty(ctlPrimaryDataLink.ConnectionStringWithoutProvider))
            {
                errProvider.SetError(pnlDataLinkControl, Strings_Snapin_Forms.Error_PrimaryConnectionMissing);
            }
            else
            {
                try
                {
                    // Every path below restores the cursor in the finally block, even when the
                    // provider lookup throws.
                    DWFormsUtilities.SetClientBusy();
                    if (m_enumFormMode == FormMode.Modify)
                    {
                        // Modify initializes the providers under the registration's UniqueName;
                        // errors from the lookup reach the outer catch blocks below.
                        IRepositoryRegistration registration = m_repoConnection.CommonObjectStore;

                        // we need a separate security database for the login control
                        COSLoginControlProviders initProviders = Tree.Root.GetCOSLoginControlProviders(ctlPrimaryDataLink.ConnectionStringWithoutProvider, GetPrimaryDatabaseType());

                        // init the login control
                        this.m_ctlLogin.InitializeProviders(
                            registration.UniqueName
                            , initProviders);
                    }
                    else
                    {
                        // we need a separate security database for the login control
                        if (!string.IsNullOrEmpty(ctlPrimaryDataLink.ConnectionStringWithoutProvider))
                        {
                            // err provider catches connection errors later with better explanations
                            try
                            {
                                // Create has no registration yet, so the providers are initialized
                                // under the fixed name "empty", and any failure is swallowed here.
                                COSLoginControlProviders initProviders = Tree.Root.GetCOSLoginControlProviders(ctlPrimaryDataLink.ConnectionStringWithoutProvider, GetPrimaryDatabaseType());

                                // init the login control
                                this.m_ctlLogin.InitializeProviders("empty", initProviders);
                            }
                            catch
                            {
                            }
                        }
                    }
                }
                catch (DWCoreNotSupportedDatabaseVersionException)
                {
                }
                catch (DWCoreMissingRepositoryException rEx)
                {
                    // A missing repository shows its own exception message; an unsupported
                    // database version above is ignored without an error.
                    errProvider.SetError(pnlDataLinkControl, rEx.Message);
                }
                catch (Exception)
                {
                    // Any other failure becomes a generic "not valid or not reachable" error on
                    // the connection panel.
                    errProvider.SetError(pnlDataLinkControl, Strings_Snapin_Forms.Error_PrimaryConnectionNotValidOrNotReachable);
                }
                finally
                {
                    DWFormsUtilities.SetClientReady();
                }
            }
        }
        /// <summary>
        /// Lays out the tab control and buttons with 8 pixel margins and stacks the options rows
        /// with 16 pixel insets, under a busy cursor.
        /// </summary>
        private void ResizeHandler()
        {
            try
            {
                DWFormsUtilities.SetClientBusy();

                // For a 500 by 400 client area with 23 pixel buttons, the tab is placed at 8,8
                // with size 484 by 353 and the buttons sit at top 369.
                tabMain.Left = 8;
                tabMain.Top = 8;
                tabMain.Width = ClientSize.Width - 16;
                tabMain.Height = ClientSize.Height - btnOK.Height - 24;

                // All three pages take the full tab size, so their ClientSize drives the row
                // widths below.
                tabpRepository.Size = tabMain.Size;
                tabpConnections.Size = tabMain.Size;
                tabpOptions.Size = tabMain.Size;

                btnHelp.Left = tabMain.Left;
                btnHelp.Top = tabMain.Top + tabMain.Height + 8;

                // Cancel is right aligned 8 pixels from the edge and OK sits 8 pixels to its left;
                // Help stays at the left margin.
                btnCancel.Left = ClientSize.Width - 8 - btnCancel.Width;
                btnCancel.Top = btnHelp.Top;

                btnOK.Top = btnHelp.Top;
                btnOK.Left = btnCancel.Left - 8 - btnOK.Width;

                lblRepositoryName.Left = 16;
                lblRepositoryName.Top = 16;
                // Labels and text boxes span the options page minus 16 pixels on each side.
                lblRepositoryName.Width = tabpOptions.ClientSize.Width - 16 - 16;

                this.txtRepositoryName.Left = lblRepositoryName.Left;
                this.txtRepositoryName.Top = lblRepositoryName.Bottom;
                this.txtRepositoryName.Width = lblRepositoryName.Width;

                this.lblDescription.Left = lblRepositoryName.Left;
                this.lblDescription.Top = txtRepositoryName.Bottom + 8;
                this.lblDescription.Width = lblRepositoryName.Width;

                this.txtDescription.Left = lblDescription.Left;
                this.txtDescription.Top = lblDescription.Bottom + 8;
                this.txtDescription.Width = lblDescription.Width;

                lblCulture.Left = lblRepositoryName.Left;
                // The culture row starts below the access level panel, so the hidden rows keep
                // their place under it.
                lblCulture.Top = plnAccessLevel.Bottom + 8;

                cboCulture.Left = lblCulture.Left + lblCulture.Width;
                cboCulture.Top = lblCulture.Top;
                cboCulture.Width = tabpOptions.ClientSize.Width - 16 - lblCulture.Width - 16;

                this.lblRemoting.Left = lblCulture.Left;
                this.lblRemoting.Top = lblCulture.Bottom + 8;

                this.chkRemoting.Left = lblRemoting.Left + lblRemoting.Width;
                this.chkRemoting.Top = lblRemoting.Top;
                this.chkRemoting.Width = cboCulture.Width;

                // Computer name and port are indented 16 more pixels than the remoting row, as
                // sub-options of it.
                this.lblComputerName.Left = lblRemoting.Left + 16;
                this.lblComputerName.Top = lblRemoting.Bottom + 8;

                this.txtComputerName.Left = lblComputerName.Left + lblComputerName.Width;
                this.txtComputerName.Top = lblComputerName.Top;
                this.txtComputerName.Width = cboCulture.Width;

                this.lblPortNumber.Left = lblComputerName.Left;
                this.lblPortNumber.Top = lblComputerName.Top + lblComputerName.Height + 8;

                this.numPortNumber.Left = lblPortNumber.Left + lblPortNumber.Width;
                this.numPortNumber.Top = lblPortNumber.Top;
                this.numPortNumber.Width = this.txtComputerName.Width;
            }
            finally
            {
                DWFormsUtilities.SetClientReady();
            }
        }
        /// <summary>
        /// Sets the caption by mode and the button and split label texts from string resources.
        /// </summary>
        private void Localize()
        {
            if (m_enumFormMode == FormMode.Create)
            {
                this.Text = StringResource.Singleton.GetString("Cap_NewCommonObjectStoreRegistration");
            }
            else
            {
                // The Modify caption appends the registration name, which needs m_repoConnection
                // to be set.
                this.Text = StringResource.Singleton.GetString("Cap_RegistrationProperties") + " - " +
                            m_repoConnection.CommonObjectStore.Name;
            }
            slblPrimaryConnection.Text = Strings_Snapin_Forms.Label_PrimaryConnection;
            slblSecondaryConnections.Text = Strings_Snapin_Forms.Label_SecondaryConnections;
            btnOK.Text = StringResource.Singleton.GetString("Btn_OK");
            btnCancel.Text = StringResource.Singleton.GetString("Btn_Cancel");
            btnHelp.Text = StringResource.Singleton.GetString("Btn_Help");
        }
        /// <summary>
        /// Picks the help topic by mode; F1 and the Help button both come here.
        /// </summary>
        private void ShowHelp()
        {

            if (m_enumFormMode == FormMode.Create)
            {
                Torvodex.Common.Controls.HelpProvider.Singleton.ShowHelp(HelpTopics.COSWizardRegistration);
            }
            else if (m_enumFormMode == FormMode.Modify)
            {
                Torvodex.Common.Controls.HelpProvider.Singleton.ShowHelp(HelpTopics.CommonObjectStoreProperties);
            }
        }
        /// <summary>
        /// In Modify mode the database type, connection label and data link are editable only while
        /// the repository is not connected; in Create mode they are always editable.
        /// </summary>
        private void SetConnectionsState()
        {
            if (m_enumFormMode == FormMode.Modify)
            {
                lblPrimaryConnectionStringDescription.Enabled = !m_repoConnection.Connected;
                cboDatabaseType.Enabled = !m_repoConnection.Connected;
                ctlPrimaryDataLink.Enabled = !m_repoConnection.Connected;
            }
            else
            {
                lblPrimaryConnectionStringDescription.Enabled = true;
                cboDatabaseType.Enabled = true;
                ctlPrimaryDataLink.Enabled = true;
            }
        }
        /// <summary>
        /// Applies the same connected lock to culture and remoting, then recomputes the remoting
        /// sub-controls.
        /// </summary>
        private void SetOptionsState()
        {
            if (m_enumFormMode == FormMode.Modify)
            {
                cboCulture.Enabled = !m_repoConnection.Connected;
                chkRemoting.Enabled = !m_repoConnection.Connected;
            }
            else
            {
                cboCulture.Enabled = true;
                chkRemoting.Enabled = true;
            }
            SetRemtingState();
        }
        /// <summary>
        /// Enables remoting and its computer name and port rows; skipped entirely while
        /// FillControls has the flag cleared.
        /// </summary>
        private void SetRemtingState()
        {
            if (m_blnAllowControlStateChangedEvent == false)
            {
                return;
            }

            try
            {
                DWFormsUtilities.SetClientBusy();
                //
                // called from constructor and by event
                //
                if (m_enumFormMode == FormMode.Modify)
                {
                    // A connected registration locks every remoting control, whatever the checkbox
                    // says.
                    if (m_repoConnection.Connected)
                    {
                        lblRemoting.Enabled = false;
                        chkRemoting.Enabled = false;
                        txtComputerName.Enabled = false;
                        numPortNumber.Enabled = false;
                        lblComputerName.Enabled = false;
                        lblPortNumber.Enabled = false;
                    }
                    else
                    {
                        lblRemoting.Enabled = true;
                        chkRemoting.Enabled = true;
                        // Otherwise computer name and port follow the checkbox, so unchecking
                        // remoting disables both rows.
                        txtComputerName.Enabled = this.chkRemoting.Checked;
                        numPortNumber.Enabled = this.chkRemoting.Checked;
                        lblComputerName.Enabled = this.chkRemoting.Checked;
                        lblPortNumber.Enabled = this.chkRemoting.Checked;
                    }
                }
                else
                {
                    lblRemoting.Enabled = true;
                    chkRemoting.Enabled = true;
                    txtComputerName.Enabled = this.chkRemoting.Checked;
                    numPortNumber.Enabled = this.chkRemoting.Checked;
                    lblComputerName.Enabled = this.chkRemoting.Checked;
                    lblPortNumber.Enabled = this.chkRemoting.Checked;
                }
            }
            finally
            {
                DWFormsUtilities.SetClientReady();
            }
        }
        /// <summary>
        /// Index 0 maps to OleDB and any other index, including -1 with no selection, maps to
        /// OracleODP.
        /// </summary>
        private DatabaseProviderType GetPrimaryDatabaseType()
        {
            if (cboDatabaseType.SelectedIndex == 0)
            {
                return DatabaseProviderType.OleDB;
            }
            return DatabaseProviderType.OracleODP;
        }
        /// <summary>
        /// OleDB selects index 0 and any other provider, OracleDataDirect included, selects the
        /// Oracle item.
        /// </summary>
        private void SetPrimaryDatabaseTypeCombo(DatabaseProviderType databaseType)
        {
            cboDatabaseType.SelectedIndex = databaseType == DatabaseProviderType.OleDB
                                                    ? 0
                                                    : 1;
        }
        /// <summary>
        /// Checks the form, sets error icons, switches to the tab holding the first kind of
        /// problem, and returns true only when every check passes.
        /// </summary>
        private bool ValidateForm()
        {
            // Three flags keep track of login, connection and field errors so the tab choice below
            // can rank them.
            bool blnReturn = true;
            bool blnConnectionReturn = true;
            bool blnValidationReturn = true;

            // The connection panel error is not cleared here; RefreshLoginControl owns it.
            errProvider.SetError(txtRepositoryName, string.Empty);
            errProvider.SetError(txtComputerName, string.Empty);
            errProvider.SetError(numPortNumber, string.Empty);

            // Trimming writes back into the boxes, so the saved name, description and computer
            // name carry no outer spaces.
            txtRepositoryName.Text = txtRepositoryName.Text.Trim();
            txtDescription.Text = txtDescription.Text.Trim();
            txtComputerName.Text = txtComputerName.Text.Trim();

            if (string.IsNullOrEmpty(txtRepositoryName.Text))
            {
                blnValidationReturn = false;
                errProvider.SetError(txtRepositoryName, Strings_Snapin_Forms.Error_RegistrationNameCannotBeEmpty);
            }
            // Duplicate names are rejected only in Create mode; in Modify the name box is locked.
            if (m_enumFormMode == FormMode.Create && DWCoreConfiguration.Singleton.GetRepositoryRegistration(txtRepositoryName.Text) != null)
            {
                blnValidationReturn = false;
                errProvider.SetError(txtRepositoryName, Strings_Snapin_Forms.Error_RegistrationNameAlreadyExists);
            }

            // The login control reports its own errors; this only records the failure for tab
            // selection.
            if (m_ctlLogin.ValidateAuthInfo() == false)
            {
                blnReturn = false;
            }

            // A computer name is required only when remoting is checked.
            if (this.chkRemoting.Checked && string.IsNullOrEmpty(this.txtComputerName.Text))
            {
                blnValidationReturn = false;
                errProvider.SetError(txtComputerName, Strings_Snapin_Forms.Error_ComputerNameCannotBeEmpty);
            }
            if (string.IsNullOrEmpty(ctlPrimaryDataLink.ConnectionStringWithoutProvider))
            {
                blnConnectionReturn = false;
                errProvider.SetError(pnlDataLinkControl, Strings_Snapin_Forms.Error_PrimaryConnectionMissing);
            }

            // Tab priority is connection, then login, then options: an empty name plus a missing
            // connection string shows tab 0 with both icons set.
            if (blnConnectionReturn == false)
            {
                tabMain.SelectedIndex = 0;
            }
            else if (blnReturn == false)
            {
                tabMain.SelectedIndex = 1;
            }
            else if (blnValidationReturn == false)
            {
                tabMain.SelectedIndex = 2;
            }
            return (blnReturn && blnConnectionReturn && blnValidationReturn);
        }
        /// <summary>
        /// Saves the form under a busy cursor; returns true only when the registration and
        /// credentials were written, and false on a failed test, a declined prompt or a reported
        /// exception.
        /// </summary>
        private bool SaveForm()
        {
            try
            {
                DWFormsUtilities.SetClientBusy();
                if (m_enumFormMode == FormMode.Create)
                {
                    // A fresh registration built from the form is used both for the connection
                    // test and as the entry saved to the configuration.
                    var testCos = GetTestCos();

                    // The connection assigned here stays in m_repoConnection even if the test
                    // fails, so RepositoryConnection is no longer null afterwards.
                    m_repoConnection = new RepositoryConnection(testCos, m_ctlLogin.SelectedSsoProvider.ProviderType, m_ctlLogin.UserName, m_ctlLogin.Password);
                    // ConnectionTest also returns true when the login failed but the user chose to
                    // register anyway.
                    if (ConnectionTest(m_repoConnection) == true)
                    {
                        // With no access level combo, as in simple mode, the machine configuration
                        // receives the registration.
                        var configuration = m_AccessLevelComboBox != null
                                                ? m_AccessLevelComboBox.SelectedConfiguration
                                                : DWCoreConfiguration.Singleton.MachineConfiguration;
                        configuration.Registrations.Add(testCos);
                        // The authentication systems are updated before the configuration is
                        // saved, and credentials are saved last, after the registration exists.
                        m_repoConnection.UpdateAuthenticationSystems(false);
                        configuration.Save();
                        SaveCredentials();
                        return true;
                    }
                }
                // modify
                else
                {
                    // Becomes true when the edited registration may be saved; oNewConnection stays
                    // null when no new login was needed.
                    bool blnCredentialsChanged = false;
                    RepositoryConnection oNewConnection = null;

                    // connected
                    if (m_repoConnection.Connected)
                    {
                        // Changed credentials on a live connection need a disconnect, a user
                        // confirmation, and a new test login before saving.
                        if (DidConnectedConnectionInfoChange() == true)
                        {
                            // Declining the prompt, or a failed disconnect the user won't ignore,
                            // leaves blnCredentialsChanged false, so SaveForm returns false and
                            // the dialog stays open.
                            if (ConfirmDisconnect() == true)
                            {
                                if (Disconnect() == true)
                                {
                                    // The test connection is built from the form's values so the
                                    // new settings are tried before being applied to
                                    // m_repoConnection.
                                    oNewConnection = new RepositoryConnection(GetTestCos(), m_ctlLogin.SelectedSsoProvider.ProviderType, m_ctlLogin.UserName, m_ctlLogin.Password);
                                    if (ConnectionTest(oNewConnection) == true)
                                    {
                                        m_repoConnection.SsoProviderID = m_ctlLogin.SelectedSsoProvider.ProviderType;
                                        m_repoConnection.UserName = m_ctlLogin.UserName;
                                        m_repoConnection.Password = m_ctlLogin.Password;
                                        blnCredentialsChanged = true;
                                    }
                                }
                            }
                        }
                        else
                        {
                            // Unchanged credentials need no new login, so the other edits are
                            // saved directly.
                            blnCredentialsChanged = true;
                        }
                    }
                    // disconnected
                    else
                    {
                        // Without a live connection there is nothing to disconnect, but changed
                        // credentials still get a test login.
                        if (DidDisconnectedConnectionInfoChange() == true)
                        {
                            // the disconnected test will take the new CoS and try a connection
                            oNewConnection = new RepositoryConnection(GetTestCos(), m_ctlLogin.SelectedSsoProvider.ProviderType, m_ctlLogin.UserName, m_ctlLogin.Password);
                            if (ConnectionTest(oNewConnection) == true)
                            {
                                blnCredentialsChanged = true;
                            }
                        }
                        else
                        {
                            blnCredentialsChanged = true;
                        }
                    }
                    if (blnCredentialsChanged == true)
                    {
                        if (oNewConnection != null)
                        {
                            // Copies the state of the tested connection into the existing one, so
                            // callers keep the same RepositoryConnection object.
                            m_repoConnection.InitializeFrom(oNewConnection, true);
                        }
                        // if we are here we can update the repo id and password
                        m_repoConnection.SsoProviderID = m_ctlLogin.SelectedSsoProvider.ProviderType;
                        m_repoConnection.UserName = m_ctlLogin.UserName;
                        m_repoConnection.Password = m_ctlLogin.Password;
                        // Edits are written into the existing registration and saved through its
                        // parent configuration, the same one the access level combo shows.
                        UpdateWithForm(m_repoConnection.CommonObjectStore);
                        m_repoConnection.CommonObjectStore.Parent.Save();
                        SaveCredentials();
                        return true;
                    }

                }
            }
            catch (System.Exception oEx)
            {
                // Any exception is reported to the user and the method falls through to return
                // false.
                SnapinEnvironment.Singleton.Messages.Error(oEx);
            }
            finally
            {
                DWFormsUtilities.SetClientReady();
            }
            return false;
        }
        /// <summary>
        /// Stores the login control's credentials under the registry application name and the
        /// registration's UniqueName, only when a registration and form credentials both exist.
        /// </summary>
        private void SaveCredentials()
        {
            // Reads through the public property, so after SaveForm it is the connection that was
            // just created or updated.
            var commonObjectStore = RepositoryConnection.CommonObjectStore;
            if (commonObjectStore != null)
            {
                // The credentials object is keyed by application and registration; every field is
                // then overwritten from the form before saving.
                var storedCredentials = new AuthenticationCredentials(
                    SnapinEnvironment.Singleton.RegistryAppName
                    , commonObjectStore.UniqueName);

                var formCredentials = m_ctlLogin.CurrentCredentials;

                if (formCredentials != null)
                {
                    storedCredentials.SsoProviderType = formCredentials.SsoProviderType;
                    storedCredentials.Authentication = formCredentials.Authentication;
                    storedCredentials.UserName = formCredentials.UserName;
                    storedCredentials.Password = formCredentials.Password;
                    storedCredentials.SavePassword = formCredentials.SavePassword;
                    storedCredentials.AutomaticLogin = formCredentials.AutomaticLogin;

                    storedCredentials.Save();
                }
            }
        }
        /// <summary>
        /// Builds a detached registration filled from the form, used for connection tests and, in
        /// Create mode, saved as the new entry.
        /// </summary>
        private IRepositoryRegistration GetTestCos()
        {
            // The OleDB type given here is replaced by UpdateWithForm with the type chosen in the
            // combo.
            var newCos = ConfigurationFactory.CreateRegistration("cos", ConfigurationFactory.CreateDatabase("primary", DatabaseProviderType.OleDB));
            UpdateWithForm(newCos);
            return newCos;
        }
        /// <summary>
        /// Copies every form value into the registration, including the hidden culture, remoting,
        /// computer name and port values.
        /// </summary>
        private void UpdateWithForm(IRepositoryRegistration cos)
        {
            cos.Name = this.txtRepositoryName.Text;
            cos.Description = this.txtDescription.Text;
            // Relies on a culture always being selected, which InitializeControls ensures by
            // selecting index 0.
            cos.Culture = (cboCulture.SelectedItem as NodeItem<System.Globalization.CultureInfo>).Value;
            cos.UseRemoting = this.chkRemoting.Checked;
            cos.ComputerName = this.txtComputerName.Text;
            // The decimal port value converts exactly, since the control limits it to whole
            // numbers from 1 to 999999.
            cos.PortNumber = (int)this.numPortNumber.Value;
            cos.Database.Name = "primary";
            // The database is always named "primary" and its description cleared.
            cos.Database.Description = null;
            cos.Database.Type = GetPrimaryDatabaseType();
            cos.Database.ConnectionString = ctlPrimaryDataLink.ConnectionStringWithoutProvider;
        }
        /// <summary>
        /// Compares the login control's provider, user name and password with those stored on
        /// m_repoConnection.
        /// </summary>
        private bool DidConnectedConnectionInfoChange()
        {
            return m_repoConnection.DidAuthenticationInfoChange(m_ctlLogin.SelectedSsoProvider.ProviderType,  m_ctlLogin.UserName, m_ctlLogin.Password);
        }
        /// <summary>
        /// Makes the same comparison as DidConnectedConnectionInfoChange; SaveForm calls it on the
        /// disconnected branch.
        /// </summary>
        private bool DidDisconnectedConnectionInfoChange()
        {
            if (m_repoConnection.DidAuthenticationInfoChange(m_ctlLogin.SelectedSsoProvider.ProviderType, m_ctlLogin.UserName, m_ctlLogin.Password))
            {
                return true;
            }
            return false;
        }
        /// <summary>
        /// Tries a login and returns true on success, after the user resolves an SSO validation
        /// problem, or when the user chooses to continue after any other failure.
        /// </summary>
        private bool ConnectionTest(RepositoryConnection testConnection)
        {
            bool blnReturn = false;
            string strPassword = string.Empty;
            bool blnIsAccountLocked = false;

            try
            {
                // On success the connection keeps the credentials, so they are used even if the
                // user does not save them.
                testConnection.RegistrationLogin();
                // if we get here credentials are set on the datacom object.. it will be used even
                // if the user does not attempt to persist the credentials, so we are good regardless
                blnReturn = true;
            }
            catch (AlnoLix.ServerLibrary.SSOSecurityValidatorException oSSOSecurityValidatorException)
            {
                // Get the credentials. It can either be in the registry or have just been changed.
                // Use the credentials from the login control, as the Registry will only contain previous information (if anything at all)
                var authenticationRegistryManager = new AuthenticationRegistryManager();
                // Starts from the registry credentials of the registration, then overrides user
                // name and password with those being tested.
                AuthenticationCredentials oCredentials = authenticationRegistryManager.GetAuthenticationCredentials(testConnection.CommonObjectStore);
                oCredentials.UserName = testConnection.UserName;
                oCredentials.Password = testConnection.Password;

                // let the user try to fix the issues
                using (var oAuth = new SSOAuthentication(testConnection.CommonObjectStore, false))
                {
                    // Lets the user resolve the SSO problem interactively; the returned password
                    // may differ from the one entered.
                    blnReturn = LoginValidator.Validate(oSSOSecurityValidatorException, oCredentials, oAuth, out strPassword, out blnIsAccountLocked, false);
                    // A changed password is pushed into both the login control and the test
                    // connection, and UserChangedPassword becomes true for the caller.
                    if (m_ctlLogin.Password != strPassword)
                    {
                        m_ctlLogin.Password = strPassword;
                        testConnection.Password = strPassword;
                        m_bUserChangedPassword = true;
                        // attampt to connect with new password
                        if (testConnection.Connected == false)
                        {
                            // Exceptions from this retry are not caught by the sibling catch
                            // below; they leave ConnectionTest and reach the catch in SaveForm.
                            testConnection.RegistrationLogin();
                        }
                    }
                }
            }
            catch (Exception oEx)
            {
                // The two prompts differ only in wording; Yes, the default button, makes the test
                // count as passed.
                if (this.m_enumFormMode == FormMode.Create)
                {
                    blnReturn = (CommonBox.ShowCritical(
                        SnapinEnvironment.Singleton.ProductName
                        , StringExtensions.RFormat(Strings_Snapin_Forms.Error_CosRegistrationFailedRegisterAnway, oEx.Message)
                        , oEx
                        , CommonBoxButtons.YesNo
                        , CommonBoxDefaultButton.Button1) == CommonBoxResult.Yes);
                }
                else
                {
                    blnReturn = (CommonBox.ShowCritical(
                        SnapinEnvironment.Singleton.ProductName
                        , StringExtensions.RFormat(Strings_Snapin_Forms.Error_CosRegistrationFailedModifyAnway, oEx.Message)
                        , oEx
                        , CommonBoxButtons.YesNo
                        , CommonBoxDefaultButton.Button1) == CommonBoxResult.Yes);
                }
            }
            return blnReturn;
        }
        /// <summary>
        /// Returns true only when the user answers Yes to reconnecting with the changed
        /// information.
        /// </summary>
        private bool ConfirmDisconnect()
        {
            if (CommonBox.ShowWarning(
                SnapinEnvironment.Singleton.ProductName
                , Strings_Snapin_Forms.Question_ConnectionInfoChangedWantToConnect
                , CommonBoxButtons.YesNo) != CommonBoxResult.Yes)
            {
                return false;
            }
            return true;
        }
        /// <summary>
        /// Logs out of m_repoConnection; if that throws, the user may still continue, and only a No
        /// answer returns false.
        /// </summary>
        private bool Disconnect()
        {
            try
            {
                m_repoConnection.LogOut();
                return true;
            }
            catch (System.Exception oEx)
            {
                if (CommonBox.ShowWarning(
                    SnapinEnvironment.Singleton.ProductName
                    , StringExtensions.RFormat(Strings_Snapin_Forms.Question_DisconnectFailedBecauseOfErrorShowContinueAnyway, oEx.Message)
                    , CommonBoxButtons.YesNo) != CommonBoxResult.Yes)
                {
                    return false;
                }
            }
            return true;
        }
        //
        // PROTECTED METHODS
        //
        protected override void Dispose(bool disposing)
        {
            // Disposes the components container, which owns the tooltip and error provider, before
            // the base form cleans up.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }


        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmCosRegistration));
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.lblComputerName = new System.Windows.Forms.Label();
            this.lblPortNumber = new System.Windows.Forms.Label();
            this.lblRemoting = new System.Windows.Forms.Label();
            this.numPortNumber = new System.Windows.Forms.NumericUpDown();
            this.txtComputerName = new System.Windows.Forms.TextBox();
            this.chkRemoting = new System.Windows.Forms.CheckBox();
            this.lblCulture = new System.Windows.Forms.Label();
            this.tabMain = new System.Windows.Forms.TabControl();
            this.tabpConnections = new System.Windows.Forms.TabPage();
            this.pnlDataLinkControl = new System.Windows.Forms.Panel();
            this.cboDatabaseType = new System.Windows.Forms.ComboBox();
            this.lblDatabaseType = new System.Windows.Forms.Label();
            this.lblPrimaryConnectionStringDescription = new System.Windows.Forms.Label();
            this.tabpRepository = new System.Windows.Forms.TabPage();
            this.pnlLoginControl = new System.Windows.Forms.Panel();
            this.tabpOptions = new System.Windows.Forms.TabPage();
            this.plnAccessLevel = new System.Windows.Forms.Panel();
            this.lblAccessLevel = new System.Windows.Forms.Label();
            this.txtDescription = new System.Windows.Forms.TextBox();
            this.lblDescription = new System.Windows.Forms.Label();
            this.txtRepositoryName = new System.Windows.Forms.TextBox();
            this.lblRepositoryName = new System.Windows.Forms.Label();
            this.cboCulture = new System.Windows.Forms.ComboBox();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnHelp = new System.Windows.Forms.Button();
            this.helpProvider1 = new System.Windows.Forms.HelpProvider();
            this.errProvider = new System.Windows.Forms.ErrorProvider(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.numPortNumber)).BeginInit();
            this.tabMain.SuspendLayout();
            this.tabpConnections.SuspendLayout();
            this.tabpRepository.SuspendLayout();
            this.tabpOptions.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.errProvider)).BeginInit();
            this.SuspendLayout();
            // 
            // lblComputerName
            // 
            resources.ApplyResources(this.lblComputerName, "lblComputerName");
            this.lblComputerName.Name = "lblComputerName";
            this.helpProvider1.SetShowHelp(this.lblComputerName, ((bool)(resources.GetObject("lblComputerName.ShowHelp"))));
            // 
            // lblPortNumber
            // 
            resources.ApplyResources(this.lblPortNumber, "lblPortNumber");
            this.lblPortNumber.Name = "lblPortNumber";
            this.helpProvider1.SetShowHelp(this.lblPortNumber, ((bool)(resources.GetObject("lblPortNumber.ShowHelp"))));
            // 
            // lblRemoting
            // 
            resources.ApplyResources(this.lblRemoting, "lblRemoting");
            this.lblRemoting.Name = "lblRemoting";
            this.helpProvider1.SetShowHelp(this.lblRemoting, ((bool)(resources.GetObject("lblRemoting.ShowHelp"))));
            // 
            // numPortNumber
            // 
            resources.ApplyResources(this.numPortNumber, "numPortNumber");
            this.numPortNumber.Maximum = new decimal(new int[] {
            999999,
            0,
            0,
            0});
            this.numPortNumber.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.numPortNumber.Name = "numPortNumber";
            this.helpProvider1.SetShowHelp(this.numPortNumber, ((bool)(resources.GetObject("numPortNumber.ShowHelp"))));
            this.numPortNumber.Value = new decimal(new int[] {
            1000,
            0,
            0,
            0});
            // 
            // txtComputerName
            // 
            resources.ApplyResources(this.txtComputerName, "txtComputerName");
            this.txtComputerName.Name = "txtComputerName";
            this.helpProvider1.SetShowHelp(this.txtComputerName, ((bool)(resources.GetObject("txtComputerName.ShowHelp"))));
            // 
            // chkRemoting
            // 
            resources.ApplyResources(this.chkRemoting, "chkRemoting");
            this.chkRemoting.Name = "chkRemoting";
            this.helpProvider1.SetShowHelp(this.chkRemoting, ((bool)(resources.GetObject("chkRemoting.ShowHelp"))));
            this.chkRemoting.CheckedChanged += new System.EventHandler(this.chkRemoting_CheckedChanged);
            // 
            // lblCulture
            // 
            resources.ApplyResources(this.lblCulture, "lblCulture");
            this.lblCulture.Name = "lblCulture";
            this.helpProvider1.SetShowHelp(this.lblCulture, ((bool)(resources.GetObject("lblCulture.ShowHelp"))));
            // 
            // tabMain
            // 
            resources.ApplyResources(this.tabMain, "tabMain");
            this.tabMain.Controls.Add(this.tabpConnections);
            this.tabMain.Controls.Add(this.tabpRepository);
            this.tabMain.Controls.Add(this.tabpOptions);
            this.tabMain.Name = "tabMain";
            this.tabMain.SelectedIndex = 0;
            this.helpProvider1.SetShowHelp(this.tabMain, ((bool)(resources.GetObject("tabMain.ShowHelp"))));
            this.tabMain.SelectedIndexChanged += new System.EventHandler(this.tabMain_SelectedIndexChanged);
            // 
            // tabpConnections
            // 
            this.tabpConnections.Controls.Add(this.pnlDataLinkControl);
            this.tabpConnections.Controls.Add(this.cboDatabaseType);
            this.tabpConnections.Controls.Add(this.lblDatabaseType);
            this.tabpConnections.Controls.Add(this.lblPrimaryConnectionStringDescription);
            resources.ApplyResources(this.tabpConnections, "tabpConnections");
            this.tabpConnections.Name = "tabpConnections";
            this.helpProvider1.SetShowHelp(this.tabpConnections, ((bool)(resources.GetObject("tabpConnections.ShowHelp"))));
            // 
            // pnlDataLinkControl
            // 
            resources.ApplyResources(this.pnlDataLinkControl, "pnlDataLinkControl");
            this.pnlDataLinkControl.Name = "pnlDataLinkControl";
            this.helpProvider1.SetShowHelp(this.pnlDataLinkControl, ((bool)(resources.GetObject("pnlDataLinkControl.ShowHelp"))));
            // 
            // cboDatabaseType
            // 
            resources.ApplyResources(this.cboDatabaseType, "cboDatabaseType");
            this.cboDatabaseType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboDatabaseType.Name = "cboDatabaseType";
            this.helpProvider1.SetShowHelp(this.cboDatabaseType, ((bool)(resources.GetObject("cboDatabaseType.ShowHelp"))));
            this.cboDatabaseType.SelectedIndexChanged += new System.EventHandler(this.cboDatabaseType_SelectedIndexChanged);
            // 
            // lblDatabaseType
            // 
            resources.ApplyResources(this.lblDatabaseType, "lblDatabaseType");
            this.lblDatabaseType.Name = "lblDatabaseType";
            this.helpProvider1.SetShowHelp(this.lblDatabaseType, ((bool)(resources.GetObject("lblDatabaseType.ShowHelp"))));
            // 
            // lblPrimaryConnectionStringDescription
            // 
            resources.ApplyResources(this.lblPrimaryConnectionStringDescription, "lblPrimaryConnectionStringDescription");
            this.lblPrimaryConnectionStringDescription.Name = "lblPrimaryConnectionStringDescription";
            this.helpProvider1.SetShowHelp(this.lblPrimaryConnectionStringDescription, ((bool)(resources.GetObject("lblPrimaryConnectionStringDescription.ShowHelp"))));
            // 
            // tabpRepository
            // 
            this.tabpRepository.Controls.Add(this.pnlLoginControl);
            resources.ApplyResources(this.tabpRepository, "tabpRepository");
            this.tabpRepository.Name = "tabpRepository";
            this.helpProvider1.SetShowHelp(this.tabpRepository, ((bool)(resources.GetObject("tabpRepository.ShowHelp"))));
            // 
            // pnlLoginControl
            // 
            resources.ApplyResources(this.pnlLoginControl, "pnlLoginControl");
            this.pnlLoginControl.Name = "pnlLoginControl";
            this.helpProvider1.SetShowHelp(this.pnlLoginControl, ((bool)(resources.GetObject("pnlLoginControl.ShowHelp"))));
            // 
            // tabpOptions
            // 
            this.tabpOptions.Controls.Add(this.plnAccessLevel);
            this.tabpOptions.Controls.Add(this.lblAccessLevel);
            this.tabpOptions.Controls.Add(this.txtDescription);
            this.tabpOptions.Controls.Add(this.lblDescription);
            this.tabpOptions.Controls.Add(this.txtRepositoryName);
            this.tabpOptions.Controls.Add(this.lblRepositoryName);
            this.tabpOptions.Controls.Add(this.cboCulture);
            this.tabpOptions.Controls.Add(this.numPortNumber);
            this.tabpOptions.Controls.Add(this.lblComputerName);
            this.tabpOptions.Controls.Add(this.lblPortNumber);
            this.tabpOptions.Controls.Add(this.lblRemoting);
            this.tabpOptions.Controls.Add(this.txtComputerName);
            this.tabpOptions.Controls.Add(this.chkRemoting);
            this.tabpOptions.Controls.Add(this.lblCulture);
            resources.ApplyResources(this.tabpOptions, "tabpOptions");
            this.tabpOptions.Name = "tabpOptions";
            this.helpProvider1.SetShowHelp(this.tabpOptions, ((bool)(resources.GetObject("tabpOptions.ShowHelp"))));
            // 
            // plnAccessLevel
            // 
            resources.ApplyResources(this.plnAccessLevel, "plnAccessLevel");
            this.plnAccessLevel.Name = "plnAccessLevel";
            // 
            // lblAccessLevel
            // 
            this.lblAccessLevel.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(this.lblAccessLevel, "lblAccessLevel");
            this.lblAccessLevel.Name = "lblAccessLevel";
            this.helpProvider1.SetShowHelp(this.lblAccessLevel, ((bool)(resources.GetObject("lblAccessLevel.ShowHelp"))));
            // 
            // txtDescription
            // 
            resources.ApplyResources(this.txtDescription, "txtDescription");
            this.txtDescription.Name = "txtDescription";
            this.helpProvider1.SetShowHelp(this.txtDescription, ((bool)(resources.GetObject("txtDescription.ShowHelp"))));
            // 
            // lblDescription
            // 
            this.lblDescription.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(this.lblDescription, "lblDescription");
            this.lblDescription.Name = "lblDescription";
            this.helpProvider1.SetShowHelp(this.lblDescription, ((bool)(resources.GetObject("lblDescription.ShowHelp"))));
            // 
            // txtRepositoryName
            // 
            resources.ApplyResources(this.txtRepositoryName, "txtRepositoryName");
            this.txtRepositoryName.Name = "txtRepositoryName";
            this.helpProvider1.SetShowHelp(this.txtRepositoryName, ((bool)(resources.GetObject("txtRepositoryName.ShowHelp"))));
            // 
            // lblRepositoryName
            // 
            this.lblRepositoryName.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(this.lblRepositoryName, "lblRepositoryName");
            this.lblRepositoryName.Name = "lblRepositoryName";
            this.helpProvider1.SetShowHelp(this.lblRepositoryName, ((bool)(resources.GetObject("lblRepositoryName.ShowHelp"))));
            // 
            // cboCulture
            // 
            this.cboCulture.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.cboCulture, "cboCulture");
            this.cboCulture.Name = "cboCulture";
            this.helpProvider1.SetShowHelp(this.cboCulture, ((bool)(resources.GetObject("cboCulture.ShowHelp"))));
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.helpProvider1.SetShowHelp(this.btnCancel, ((bool)(resources.GetObject("btnCancel.ShowHelp"))));
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            this.helpProvider1.SetShowHelp(this.btnOK, ((bool)(resources.GetObject("btnOK.ShowHelp"))));
            this.btnOK.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // btnHelp
            // 
            resources.ApplyResources(this.btnHelp, "btnHelp");
            this.btnHelp.Name = "btnHelp";
            this.helpProvider1.SetShowHelp(this.btnHelp, ((bool)(resources.GetObject("btnHelp.ShowHelp"))));
            this.btnHelp.Click += new System.EventHandler(this.btnHelp_Click);
            // 
            // errProvider
            // 
            this.errProvider.ContainerControl = this;
            resources.ApplyResources(this.errProvider, "errProvider");
            // 
            // frmCosRegistration
            // 
            this.AcceptButton = this.btnOK;
            resources.ApplyResources(this, "$this");
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.btnHelp);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.tabMain);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmCosRegistration";
            this.helpProvider1.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
            this.Activated += new System.EventHandler(this.frmCosRegistration_Activated);
            this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.frmCosRegistration_HelpRequested);
            this.Resize += new System.EventHandler(this.frmCosRegistration_Resize);
            ((System.ComponentModel.ISupportInitialize)(this.numPortNumber)).EndInit();
            this.tabMain.ResumeLayout(false);
            this.tabpConnections.ResumeLayout(false);
            this.tabpRepository.ResumeLayout(false);
            this.tabpOptions.ResumeLayout(false);
            this.tabpOptions.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.errProvider)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private IContainer components;
        private ToolTip toolTip1;

        //
        // CONTROLS
        //
        private TabControl tabMain;
        private TabPage tabpRepository;
        private AlnoLix.Controls.ctlDataLink ctlPrimaryDataLink;
        private Torvodex.Common.Controls.SplitLabel slblPrimaryConnection;
        private Torvodex.Common.Controls.SplitLabel slblSecondaryConnections;
        private ErrorProvider errProvider;
        private TabPage tabpConnections;
        private Button btnCancel;
        private Button btnOK;
        private Button btnHelp;
        private Panel pnlLoginControl;
        private ComboBox cboCulture;
        private Panel pnlDataLinkControl;
        private TextBox txtDescription;
        private Label lblDescription;
        private TextBox txtRepositoryName;
        private Label lblRepositoryName;
        private TabPage tabpOptions;
        /// <summary>
        /// Null in Create mode until SaveForm builds one; in Modify mode the caller's connection,
        /// which SaveForm updates in place.
        /// </summary>
        private RepositoryConnection m_repoConnection;
        private Label lblComputerName;
        private Label lblPortNumber;
        private Label lblRemoting;
        private NumericUpDown numPortNumber;
        private TextBox txtComputerName;
        private CheckBox chkRemoting;
        private Label lblCulture;
        private Torvodex.Common.Controls.COSLoginControl m_ctlLogin;
        private Label lblPrimaryConnectionStringDescription;
        private ComboBox cboDatabaseType;
        private Label lblDatabaseType;
        /// <summary>
        /// Created in Initialize; decides whether FillControls runs at once or from its
        /// LoadStateEvent.
        /// </summary>
        private PersistWindowState m_PersistWindowsState;
        private Label lblAccessLevel;
        private Panel plnAccessLevel;
        /// <summary>
        /// Null in simple Create mode; SaveForm uses its null check to choose the machine
        /// configuration.
        /// </summary>
        private AlnoLix.Tools.Configuration.AccessLevelComboBox m_AccessLevelComboBox;
        /// <summary>
        /// Set by ConnectionTest when SSO validation produced a new password.
        /// </summary>
        private bool m_bUserChangedPassword;
        /// <summary>
        /// Starts true; FillControls clears it only while loading Modify values, which mutes
        /// SetRemtingState and the database type handler.
        /// </summary>
        private bool m_blnAllowControlStateChangedEvent = true;

        /// <summary>
        /// After a successful OK this is the connection that was tested or updated; in Create mode
        /// it is null before SaveForm.
        /// </summary>
        public RepositoryConnection RepositoryConnection { get { return m_repoConnection; } }
        public bool UserChangedPassword { get { return m_bUserChangedPassword; } }

        /// <summary>
        /// Runs when the saved window state loads: shows the form first, then fills it, under a
        /// busy cursor.
        /// </summary>
        private void persistWin_LoadStateEvent(object sender, PersistEventArgs e)
        {
            try
            {
                DWFormsUtilities.SetClientBusy();
                base.Show();
                Update();
                FillControls();
            }
            finally
            {
                DWFormsUtilities.SetClientReady();
            }
        }
        /// <summary>
        /// Moves focus to the main control of the selected tab; index 0 is connections, 1 login and
        /// 2 options.
        /// </summary>
        private void tabMain_SelectedIndexChanged(object sender, EventArgs e)
        {
            switch (this.tabMain.SelectedIndex)
            {
                case 0:
                    this.cboDatabaseType.Focus();
                    break;
                case 1:
                    this.m_ctlLogin.Focus();
                    break;
                // Create focuses the name box, while Modify focuses the description because the
                // name box is disabled there.
                case 2:
                    if (m_enumFormMode == FormMode.Create)
                    {
                        this.txtRepositoryName.Focus();
                    }
                    else
                    {
                        this.txtDescription.Focus();
                    }
                    break;
                default:
                    break;
            }
        }
        /// <summary>
        /// Each activation re-runs layout and focus; the handler it calls ignores its arguments, so
        /// nulls are fine.
        /// </summary>
        private void frmCosRegistration_Activated(object sender, EventArgs e)
        {
            this.ResizeHandler();
            tabMain_SelectedIndexChanged(null, null);
        }
        private void frmCosRegistration_Resize(object sender, EventArgs e)
        {
            this.ResizeHandler();
        }
        #region control state change handlers
        /// <summary>
        /// Toggling remoting enables or disables the computer name and port rows through
        /// SetRemtingState.
        /// </summary>
        private void chkRemoting_CheckedChanged(object sender, EventArgs e)
        {
            SetRemtingState();
        }
        private void cboDatabaseType_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Guards the call made while InitializeControls selects index 0 before
            // ctlPrimaryDataLink exists.
            if (this.ctlPrimaryDataLink == null)
            {
                return;
            }
            if (m_blnAllowControlStateChangedEvent == true)
            {
                // A type change resets the data link to an empty string, so a connection string
                // typed for the other provider is discarded.
                this.ctlPrimaryDataLink.InitializeDataLinks(GetPrimaryDatabaseType(), string.Empty);
                RefreshLoginControl();
            }
        }
        /// <summary>
        /// Each connection string edit revalidates it and reloads the login providers.
        /// </summary>
        private void ctlPrimaryDataLink_ConnectionStringChanged(object sender, EventArgs e)
        {
            RefreshLoginControl();
        }
        #endregion
        #region button handlers
        /// <summary>
        /// The dialog closes with OK only when validation and saving both succeed; otherwise it
        /// stays open showing errors or messages.
        /// </summary>
        private void btnSave_Click(object sender, EventArgs e)
        {
            if (this.ValidateForm() == true)
            {
                if (this.SaveForm() == true)
                {
                    this.DialogResult = DialogResult.OK;
                    this.Close();
                }
            }
        }
        /// <summary>
        /// Cancel leaves m_repoConnection and the configuration as they were, since nothing is
        /// written before SaveForm.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }
        private void btnHelp_Click(object sender, EventArgs e)
        {
            ShowHelp();
        }
        private void frmCosRegistration_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            ShowHelp();
        }
        /// <summary>
        /// Shows the connection string help for the selected provider: SQL Server for OleDB and
        /// Oracle for both Oracle types; any other type shows nothing.
        /// </summary>
        private void ctlPrimaryDataLink_OnHelpEvent(object sender, EventArgs e)
        {
            switch (GetPrimaryDatabaseType())
            {
                case DatabaseProviderType.OleDB:
                    Torvodex.Common.Controls.HelpProvider.Singleton.ShowHelp(HelpTopics.PrimaryConnectionStringMSSql);
                    return;

                case DatabaseProviderType.OracleODP:
                case DatabaseProviderType.OracleDataDirect:
                    Torvodex.Common.Controls.HelpProvider.Singleton.ShowHelp(HelpTopics.PrimaryConnectionStringOracle);
                    return;
            }
        }
        #endregion
    }
}
