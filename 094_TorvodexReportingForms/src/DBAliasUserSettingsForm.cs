using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Torvodex.Olap.ObjectModel;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.Forms.Resources;

namespace Torvodex.Reporting.Forms
{
    /// <summary>
    /// The user's login details for database aliases: one row per alias with its user name and the
    /// error of its last login. OK stores the details in the aliases and logs the aliases in; aliases
    /// that still fail keep the dialog open with their new error. In administration mode the details
    /// are only stored.
    /// </summary>
    public class DBAliasUserSettingsForm : Form
    {
        /// <summary>Why the dialog is shown.</summary>
        public enum Mode
        {
            /// <summary>Aliases failed at the first login of the session; they may be ignored.</summary>
            LoginFirstTime,
            /// <summary>Aliases failed while connecting; their connections may be ignored.</summary>
            ConnectingLogin,
            /// <summary>One alias has not enough login details to log in.</summary>
            DBAliasLoginFailed,
            /// <summary>The user edits the login details of all aliases.</summary>
            Administration
        }

        /// <summary>How the user left the dialog.</summary>
        public enum Result
        {
            OK,
            Cancel,
            Ignore,
            IgnoreConnections
        }

        private readonly IApplicationConnection connection;
        private readonly Mode mode;
        private readonly List<IDatabaseAlias> aliases = new List<IDatabaseAlias>();
        private readonly Dictionary<string, string> errors = new Dictionary<string, string>();
        private readonly Dictionary<string, string[]> pending = new Dictionary<string, string[]>();

        private readonly ListView lvAliases = new ListView();
        private readonly Label lblUser = new Label();
        private readonly TextBox tbUser = new TextBox();
        private readonly Label lblPassword = new Label();
        private readonly TextBox tbPassword = new TextBox();
        private readonly Button btnOK = new Button();
        private readonly Button btnIgnore = new Button();
        private readonly Button btnCancel = new Button();

        public DBAliasUserSettingsForm(IApplicationConnection connection, Mode mode)
        {
            this.connection = connection;
            this.mode = mode;
            UserResult = Result.Cancel;
            InitializeComponent();
        }

        /// <summary>How the user left the dialog (Cancel until a button closes it).</summary>
        public Result UserResult { get; private set; }

        /// <summary>
        /// Shows the aliases (all aliases of the connection's OLAP subsystem where none are given)
        /// with the login errors by alias unique name.
        /// </summary>
        public void Initialize(List<IDatabaseAlias> databaseAliases, Dictionary<string, string> loginErrors)
        {
            aliases.Clear();
            errors.Clear();
            pending.Clear();
            if (databaseAliases != null)
            {
                aliases.AddRange(databaseAliases);
            }
            else if (connection != null && connection.OlapSubSystem != null)
            {
                aliases.AddRange(connection.OlapSubSystem.DatabaseAliases);
            }
            if (loginErrors != null)
            {
                foreach (KeyValuePair<string, string> error in loginErrors)
                {
                    errors[error.Key] = error.Value;
                }
            }
            FillAliases();
        }

        private void InitializeComponent()
        {
            Text = Strings.DBAliasUserSettings_Caption;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(520, 330);

            lvAliases.View = View.Details;
            lvAliases.FullRowSelect = true;
            lvAliases.HideSelection = false;
            lvAliases.MultiSelect = false;
            lvAliases.Columns.Add(Strings.DBAliasUserSettings_Column_Alias, 140);
            lvAliases.Columns.Add(Strings.DBAliasUserSettings_Column_User, 110);
            lvAliases.Columns.Add(Strings.DBAliasUserSettings_Column_Status, 240);
            lvAliases.SetBounds(10, 10, 500, 200);
            lvAliases.SelectedIndexChanged += OnAliasSelected;

            lblUser.Text = Strings.DBAliasUserSettings_User;
            lblUser.SetBounds(10, 222, 100, 20);
            tbUser.SetBounds(110, 220, 200, 20);
            tbUser.TextChanged += OnCredentialsChanged;
            lblPassword.Text = Strings.DBAliasUserSettings_Password;
            lblPassword.SetBounds(10, 250, 100, 20);
            tbPassword.SetBounds(110, 248, 200, 20);
            tbPassword.UseSystemPasswordChar = true;
            tbPassword.TextChanged += OnCredentialsChanged;

            btnOK.Text = Strings.Common_OK;
            btnOK.SetBounds(270, 295, 75, 23);
            btnOK.Click += OnOK;
            btnIgnore.Text = mode == Mode.ConnectingLogin ? Strings.DBAliasUserSettings_IgnoreConnections : Strings.DBAliasUserSettings_Ignore;
            btnIgnore.SetBounds(352, 295, 75, 23);
            btnIgnore.Visible = mode == Mode.LoginFirstTime || mode == Mode.ConnectingLogin;
            btnIgnore.Click += OnIgnore;
            btnCancel.Text = Strings.Common_Cancel;
            btnCancel.SetBounds(435, 295, 75, 23);
            btnCancel.DialogResult = DialogResult.Cancel;
            btnCancel.Click += delegate { UserResult = Result.Cancel; };

            AcceptButton = btnOK;
            CancelButton = btnCancel;
            Controls.AddRange(new Control[] { lvAliases, lblUser, tbUser, lblPassword, tbPassword, btnOK, btnIgnore, btnCancel });
        }

        private void FillAliases()
        {
            lvAliases.BeginUpdate();
            lvAliases.Items.Clear();
            foreach (IDatabaseAlias alias in aliases)
            {
                ListViewItem item = lvAliases.Items.Add(alias.UniqueName);
                item.Tag = alias;
                item.SubItems.Add(UserOf(alias));
                item.SubItems.Add(StatusOf(alias));
            }
            lvAliases.EndUpdate();
            if (lvAliases.Items.Count > 0)
            {
                lvAliases.Items[0].Selected = true;
            }
            OnAliasSelected(this, EventArgs.Empty);
        }

        private string UserOf(IDatabaseAlias alias)
        {
            string[] credentials;
            if (pending.TryGetValue(alias.UniqueName, out credentials))
            {
                return credentials[0];
            }
            IDatabaseAliasUserSettings settings = alias.CurrentUserSettings;
            return settings != null ? settings.UserName ?? string.Empty : string.Empty;
        }

        private string StatusOf(IDatabaseAlias alias)
        {
            string error;
            if (errors.TryGetValue(alias.UniqueName, out error))
            {
                return error;
            }
            return alias.Connected ? Strings.DBAliasUserSettings_Connected : string.Empty;
        }

        private IDatabaseAlias SelectedAlias
        {
            get { return lvAliases.SelectedItems.Count > 0 ? lvAliases.SelectedItems[0].Tag as IDatabaseAlias : null; }
        }

        private bool filling;

        private void OnAliasSelected(object sender, EventArgs e)
        {
            IDatabaseAlias alias = SelectedAlias;
            filling = true;
            tbUser.Enabled = tbPassword.Enabled = alias != null;
            tbUser.Text = alias != null ? UserOf(alias) : string.Empty;
            string[] credentials;
            tbPassword.Text = alias != null && pending.TryGetValue(alias.UniqueName, out credentials) ? credentials[1] : string.Empty;
            filling = false;
        }

        /// <summary>Keeps what is typed for the selected alias until OK stores it.</summary>
        private void OnCredentialsChanged(object sender, EventArgs e)
        {
            IDatabaseAlias alias = SelectedAlias;
            if (filling || alias == null)
            {
                return;
            }
            pending[alias.UniqueName] = new[] { tbUser.Text, tbPassword.Text };
            lvAliases.SelectedItems[0].SubItems[1].Text = tbUser.Text;
        }

        /// <summary>
        /// Stores the typed details and logs in the aliases that are not connected; an alias that
        /// fails gets its error and keeps the dialog open.
        /// </summary>
        private void OnOK(object sender, EventArgs e)
        {
            foreach (IDatabaseAlias alias in aliases)
            {
                string[] credentials;
                IDatabaseAliasUserSettings settings = alias.CurrentUserSettings;
                if (settings != null && pending.TryGetValue(alias.UniqueName, out credentials))
                {
                    settings.UserName = credentials[0];
                    settings.Password = credentials[1];
                }
            }
            pending.Clear();
            if (mode != Mode.Administration)
            {
                foreach (IDatabaseAlias alias in aliases.Where(a => !a.Connected))
                {
                    bool loggedIn;
                    try
                    {
                        loggedIn = alias.Login();
                        errors.Remove(alias.UniqueName);
                        if (!loggedIn)
                        {
                            errors[alias.UniqueName] = Strings.DBAliasUserSettings_LoginFailed;
                        }
                    }
                    catch (Exception ex)
                    {
                        errors[alias.UniqueName] = ex.Message;
                    }
                }
                if (aliases.Any(a => !a.Connected))
                {
                    FillAliases();
                    return;
                }
            }
            UserResult = Result.OK;
            DialogResult = DialogResult.OK;
        }

        private void OnIgnore(object sender, EventArgs e)
        {
            UserResult = mode == Mode.ConnectingLogin ? Result.IgnoreConnections : Result.Ignore;
            DialogResult = DialogResult.Ignore;
        }
    }
}
