using System;
using System.Web.UI;
using System.Web.UI.WebControls;
using Torvodex.onVision.WSDataProvider;

namespace Torvodex.onVision.WebServices.Controls
{
	/// <summary>
	/// The manual logon form of the central page (empty.aspx): user name and password; the logon itself goes
	/// through the page's direct-link parameters (loginName, loginPassword, loginRepository, loginProject,
	/// loginReportCatalog), which the connector reads.
	/// </summary>
	public class LoginControl : UserControl
	{
		protected TextBox loginName;
		protected TextBox loginPassword;

		protected override void CreateChildControls()
		{
			loginName = new TextBox { ID = "loginName" };
			loginPassword = new TextBox { ID = "loginPassword", TextMode = TextBoxMode.Password };
			Controls.Add(new Label { Text = Resources.Strings.DL_Login_Name });
			Controls.Add(loginName);
			Controls.Add(new Label { Text = Resources.Strings.DL_Login_Password });
			Controls.Add(loginPassword);
			Controls.Add(new Button { ID = "loginConnect", Text = Resources.Strings.DL_BTN_Connect });
		}
	}

	/// <summary>The form for changing the repository password.</summary>
	public class ChangePasswordControl : UserControl
	{
		protected override void CreateChildControls()
		{
			Controls.Add(new TextBox { ID = "oldPassword", TextMode = TextBoxMode.Password });
			Controls.Add(new TextBox { ID = "newPassword", TextMode = TextBoxMode.Password });
			Controls.Add(new TextBox { ID = "confirmedPassword", TextMode = TextBoxMode.Password });
		}
	}

	/// <summary>The form for setting a new password after the old one expired.</summary>
	public class SetPasswordControl : ChangePasswordControl
	{
	}

	/// <summary>
	/// The business databases of the report catalog with the logon the user gives for them: all of them, or
	/// only the ones whose connection failed.
	/// </summary>
	public class ChangeAliasPasswordsControl : UserControl
	{
		protected Repeater databases = new Repeater();

		public DataSources DataSources { get; private set; }

		public void LoadFailedConnections()
		{
			Show(TORVODEXSessionVariables.Instance.CurrentTorvodexConnector.GetFailedConnections(TORVODEXConnector.DEFAULT_INSTANCE_ID));
		}

		public void loadDatabases()
		{
			Show(TORVODEXSessionVariables.Instance.CurrentTorvodexConnector.GetBusinessDatabases(TORVODEXConnector.DEFAULT_INSTANCE_ID));
		}

		private void Show(DataSources dataSources)
		{
			DataSources = dataSources;
			EnsureChildControls();
			Controls.Clear();
			if (dataSources == null)
				return;
			foreach (DataSource source in dataSources.Items)
			{
				Controls.Add(new Label { Text = Server.HtmlEncode(source.Name) });
				Controls.Add(new TextBox { ID = "user_" + source.Name, Text = source.UserName });
				Controls.Add(new TextBox { ID = "password_" + source.Name, TextMode = TextBoxMode.Password });
			}
		}
	}
}
