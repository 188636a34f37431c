// Missing from the tree: the sign-in fields for a repository (provider, user, password, save
// password) that the administration snap-in (074) and the TelteVo login control (050) show.
using System;
using System.Windows.Forms;
using Torvodex.Common.Tools.Authentication;

namespace Torvodex.Common.Controls
{
	public class COSLoginControl : UserControl
	{
		/// <summary>The name of the provider offered when no list of providers is given.</summary>
		private const string BasicProviderName = "Basic authentication";

		private string m_ApplicationName;
		private string m_RepositoryName;
		private bool m_AutomaticLogin;
		private bool m_ShowSavePassword = true;
		private readonly ComboBox cboProvider = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Dock = DockStyle.Top };
		private readonly TextBox txtUserName = new TextBox { Dock = DockStyle.Top, Name = "txtUserName" };
		private readonly TextBox txtPassword = new TextBox { Dock = DockStyle.Top, UseSystemPasswordChar = true, Name = "txtPassword" };
		private readonly CheckBox chkSavePassword = new CheckBox { Dock = DockStyle.Top, Text = "Save password" };
		private readonly ErrorProvider m_Error = new ErrorProvider();

		public COSLoginControl() : this(string.Empty) { }

		public COSLoginControl(string applicationName)
		{
			m_ApplicationName = applicationName;
			Controls.Add(chkSavePassword);
			Controls.Add(txtPassword);
			Controls.Add(txtUserName);
			Controls.Add(cboProvider);
			Height = cboProvider.Height + txtUserName.Height + txtPassword.Height + chkSavePassword.Height;
			m_Error.ContainerControl = this;
		}

		/// <summary>Set when a COM host shows the control.</summary>
		public bool UsedByCom { get; set; }

		/// <summary>Offers the providers of the repository and fills in its saved credentials.</summary>
		public void InitializeProviders(string repositoryName, COSLoginControlProviders providers)
		{
			AuthenticationCredentials saved = new AuthenticationCredentials(m_ApplicationName, repositoryName);
			if (saved.Load())
			{
				InitializeProviders(saved, providers);
				return;
			}
			m_RepositoryName = repositoryName;
			Offer(providers, null);
		}

		/// <summary>Offers the providers (only the built-in basic authentication where none are given) and fills in the credentials.</summary>
		public void InitializeProviders(AuthenticationCredentials credentials, COSLoginControlProviders providers)
		{
			m_ApplicationName = credentials.ApplicationName;
			m_RepositoryName = credentials.RepositoryName;
			UserName = credentials.UserName;
			Password = credentials.Password;
			chkSavePassword.Checked = credentials.SavePassword;
			m_AutomaticLogin = credentials.AutomaticLogin;
			Offer(providers, credentials.SsoProviderType);
		}

		private void Offer(COSLoginControlProviders providers, Guid? selected)
		{
			if (providers == null)
			{
				providers = new COSLoginControlProviders();
				providers.Add(new COSLoginControlProvider(Guid.Empty, BasicProviderName, true));
			}
			cboProvider.Items.Clear();
			foreach (COSLoginControlProvider provider in providers)
			{
				cboProvider.Items.Add(provider);
				if (selected.HasValue && provider.ProviderType == selected.Value)
					cboProvider.SelectedItem = provider;
			}
			if (cboProvider.SelectedIndex < 0 && cboProvider.Items.Count > 0)
				cboProvider.SelectedIndex = 0;
		}

		public COSLoginControlProvider SelectedSsoProvider
		{
			get { return cboProvider.SelectedItem as COSLoginControlProvider; }
		}

		public string UserName
		{
			get { return txtUserName.Text; }
			set { txtUserName.Text = value ?? string.Empty; }
		}

		public string Password
		{
			get { return txtPassword.Text; }
			set { txtPassword.Text = value ?? string.Empty; }
		}

		public bool SavePassword
		{
			get { return chkSavePassword.Checked; }
			set { chkSavePassword.Checked = value; }
		}

		/// <summary>Shows or hides the save-password box.</summary>
		public bool ShowSavePassword
		{
			get { return m_ShowSavePassword; }
			set { m_ShowSavePassword = value; chkSavePassword.Visible = value; }
		}

		/// <summary>The left edge of the input fields in the control.</summary>
		public int InputControlLeft
		{
			get { return txtUserName.Left; }
		}

		/// <summary>The width of the input fields.</summary>
		public int InputWidth
		{
			get { return txtUserName.Width; }
		}

		public void FocusFirstControl()
		{
			cboProvider.Focus();
		}

		public void FocusLastControl()
		{
			if (m_ShowSavePassword) chkSavePassword.Focus();
			else txtPassword.Focus();
		}

		/// <summary>A provider must be chosen and, for one that asks for it, a user name given.</summary>
		public bool ValidateAuthInfo()
		{
			m_Error.SetError(cboProvider, string.Empty);
			m_Error.SetError(txtUserName, string.Empty);
			if (SelectedSsoProvider == null)
			{
				m_Error.SetError(cboProvider, "Choose a sign-in provider.");
				return false;
			}
			if (SelectedSsoProvider.NeedsPassword && UserName.Trim().Length == 0)
			{
				m_Error.SetError(txtUserName, "The user name must not be empty.");
				return false;
			}
			return true;
		}

		/// <summary>The credentials as entered, or null before providers are offered.</summary>
		public AuthenticationCredentials CurrentCredentials
		{
			get
			{
				if (SelectedSsoProvider == null) return null;
				return new AuthenticationCredentials(m_ApplicationName, m_RepositoryName)
				{
					SsoProviderType = SelectedSsoProvider.ProviderType,
					Authentication = SelectedSsoProvider.NeedsPassword ? AuthenticationGroupType.BasicAuthentication : AuthenticationGroupType.CustomAuthentication,
					UserName = UserName,
					Password = Password,
					SavePassword = SavePassword,
					AutomaticLogin = m_AutomaticLogin
				};
			}
		}
	}
}
