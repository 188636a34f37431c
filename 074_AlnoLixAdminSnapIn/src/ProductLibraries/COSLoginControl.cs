// Missing from the tree: Torvodex.Common.Controls.COSLoginControl of the product's common library
// (073 lacks it): the sign-in fields for a repository (provider, user, password, save password).
// It belongs in 073; it stands here until 073 has it.
using System;
using System.Windows.Forms;
using Torvodex.Common.Tools.Authentication;

namespace Torvodex.Common.Controls
{
	public class COSLoginControl : UserControl
	{
		private readonly string m_ApplicationName;
		private string m_RepositoryName;
		private readonly ComboBox cboProvider = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Dock = DockStyle.Top };
		private readonly TextBox txtUserName = new TextBox { Dock = DockStyle.Top, Name = "txtUserName" };
		private readonly TextBox txtPassword = new TextBox { Dock = DockStyle.Top, UseSystemPasswordChar = true, Name = "txtPassword" };
		private readonly CheckBox chkSavePassword = new CheckBox { Dock = DockStyle.Top, Text = "Save password" };
		private readonly ErrorProvider m_Error = new ErrorProvider();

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

		/// <summary>Offers the providers of the repository and fills in its saved credentials.</summary>
		public void InitializeProviders(string repositoryName, COSLoginControlProviders providers)
		{
			m_RepositoryName = repositoryName;
			cboProvider.Items.Clear();
			foreach (COSLoginControlProvider provider in providers)
				cboProvider.Items.Add(provider);
			AuthenticationCredentials saved = new AuthenticationCredentials(m_ApplicationName, repositoryName);
			if (saved.Load())
			{
				UserName = saved.UserName;
				Password = saved.Password;
				chkSavePassword.Checked = saved.SavePassword;
				foreach (COSLoginControlProvider provider in providers)
					if (provider.ProviderType == saved.SsoProviderType)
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
					SavePassword = SavePassword
				};
			}
		}
	}
}
