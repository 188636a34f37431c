// Missing from the tree: ctlDataLink, the connection-string editor the registration form
// (074 frmCosRegistration) puts on its connections tab. Plainest working form: the connection
// string is typed into one text box; the form reads it without its "Provider=" part.
using System;
using System.Linq;
using System.Windows.Forms;
using AlnoLix.Tools.Configuration;

namespace AlnoLix.Controls
{
	public class ctlDataLink : UserControl
	{
		private readonly TextBox txtConnectionString = new TextBox();
		private readonly Button btnHelp = new Button();
		private DatabaseProviderType m_ProviderType;

		public event EventHandler ConnectionStringChanged;
		public event EventHandler OnHelpEvent;

		public ctlDataLink()
		{
			btnHelp.Text = "?";
			btnHelp.Width = 24;
			btnHelp.Dock = DockStyle.Right;
			btnHelp.Click += (s, e) => { if (OnHelpEvent != null) OnHelpEvent(this, EventArgs.Empty); };
			txtConnectionString.Dock = DockStyle.Top;
			txtConnectionString.Name = "txtConnectionString";
			txtConnectionString.Leave += (s, e) => OnConnectionStringChanged();
			this.Controls.Add(txtConnectionString);
			this.Controls.Add(btnHelp);
			this.Height = txtConnectionString.Height;
		}

		public DatabaseProviderType ProviderType
		{
			get { return m_ProviderType; }
		}

		/// <summary>Shows the connection string of a database of the given kind.</summary>
		public void InitializeDataLinks(DatabaseProviderType providerType, string connectionString)
		{
			m_ProviderType = providerType;
			txtConnectionString.Text = connectionString ?? string.Empty;
		}

		/// <summary>The connection string as typed.</summary>
		public string ConnectionString
		{
			get { return txtConnectionString.Text.Trim(); }
			set
			{
				txtConnectionString.Text = value ?? string.Empty;
				OnConnectionStringChanged();
			}
		}

		/// <summary>The connection string without its "Provider" keyword.</summary>
		public string ConnectionStringWithoutProvider
		{
			get
			{
				return string.Join(";", ConnectionString.Split(';')
					.Where(part => !string.Equals(part.Split('=')[0].Trim(), "Provider", StringComparison.OrdinalIgnoreCase)));
			}
		}

		protected virtual void OnConnectionStringChanged()
		{
			if (ConnectionStringChanged != null)
				ConnectionStringChanged(this, EventArgs.Empty);
		}
	}
}
