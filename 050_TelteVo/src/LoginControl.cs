using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Reflection;

namespace TelteVo
{
	/// <summary>
	/// COM Visible wrapper around a user control for login into a repository
	/// </summary>
	[ClassInterface(ClassInterfaceType.AutoDual), ComVisible(true)]
	[ProgId("TelteVo.LoginControl"),
	Description("Login control"),
	Guid("13F9ECE6-65DA-4202-BD4F-A62ACBC968FC")]
	public class LoginControl : System.Windows.Forms.UserControl
	{
		#region Designer Generated Code
		private System.Windows.Forms.Panel pnlCOSLoginControl;
		private Torvodex.Common.Controls.COSLoginControl m_COSLoginControl;
		/// <summary>
		/// Only LoadValues assigns this. Initialize, InitializeDirect and InitializeCosProviderOnly
		/// read its Internal member, so LoadValues must be called first or they throw.
		/// </summary>
		private AuthenticationCredentials m_AuthenticationCredentials;
		/// <summary>
		/// In CreateTicket a non-null repository name wins over a connection string when both are
		/// set.
		/// </summary>
		private string m_RepositoryName;
		private string m_ConnectionString;
		/// <summary>
		/// Only InitializeDirect sets this, and only for SqlServer and OracleThin. Otherwise it
		/// keeps the enum's default value.
		/// </summary>
		private AlnoLix.Tools.Configuration.DatabaseProviderType m_DatabaseProviderType;
		/// <summary>
		/// Set once by ShowAccessKeys and never reset, so the Alt keystrokes are sent at most once
		/// per control.
		/// </summary>
		private bool m_AccessKeysShown;

		private System.ComponentModel.Container components = null;

		/// <summary>
		/// The register function required to register the com control
		/// </summary>
		/// <param name="t">The type</param>
		[ComRegisterFunction]
		static void ComRegister(Type t)
		{
			// The "B" format wraps the GUID in braces, e.g.
			// {13F9ECE6-65DA-4202-BD4F-A62ACBC968FC}, which is the form used for CLSID key names.
			string keyName_CLSID = @"CLSID\" + t.GUID.ToString("B");

			// The CLSID key must already exist when this runs. If it does not, OpenSubKey returns
			// null and the next line throws.
			using (Microsoft.Win32.RegistryKey key = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(keyName_CLSID, true))
			{
				// An empty "Control" subkey marks the class as an ActiveX control, so hosts that
				// list insertable controls can find it.
				key.CreateSubKey("Control").Close();
		
				// The value is stored as a decimal string in the default value of MiscStatus.
				const int MISCSTATUS = 131457;
				using (Microsoft.Win32.RegistryKey miscStatus = key.CreateSubKey("MiscStatus"))
				{
					miscStatus.SetValue(string.Empty, (MISCSTATUS).ToString());
				}

				using (Microsoft.Win32.RegistryKey typeLib = key.CreateSubKey("TypeLib"))
				{
					// The type library GUID comes from the assembly, so it stays the same as long
					// as the assembly identity does.
					Guid libGuid = Marshal.GetTypeLibGuidForAssembly(t.Assembly);
					typeLib.SetValue(string.Empty, libGuid.ToString("B"));
				}

				using (Microsoft.Win32.RegistryKey version = key.CreateSubKey("Version"))
				{
					Version ver = t.Assembly.GetName().Version;
					string verString = string.Format("{0}.{1}", ver.Major, ver.Minor);
					// An assembly without a version would register "0.0", so "1.0" is written
					// instead.
					if (verString == "0.0") verString = "1.0";
					version.SetValue(string.Empty, verString);
				}
			}
		}

		/// <summary>
		/// The unregister function required to unregister the com control
		/// </summary>
		/// <param name="t">The type</param>
		[ComUnregisterFunction]
		static void ComUnregister(Type t)
		{
			string keyName_CLSID = @"CLSID\" + t.GUID.ToString("B");
			// This removes the whole CLSID key, including the entries written by ComRegister. It
			// throws if the key is already gone.
			Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree(keyName_CLSID);
		}
		#endregion

		/// <summary>
		/// Empty until one of the Initialize methods runs. CreateTicket passes it to the
		/// authentication object as it is.
		/// </summary>
		private string m_Culture = string.Empty;
		/// <summary>
		/// Never null, because InitializeApplicationContext maps null to empty. Login always
		/// receives a string.
		/// </summary>
		private string m_AppContext = string.Empty;

		/// <summary>
		/// The constructor of the com control
		/// </summary>
		public LoginControl()
		{
			// Must run first, because it creates pnlCOSLoginControl, which InitializeLoginControl
			// adds the inner control to.
			InitializeComponent();
			InitializeLoginControl();
		}

		/// <summary>
		/// Initialize the login control
		/// </summary>
		private void InitializeLoginControl()
		{
			// Created in the constructor and never cleared, so methods without a null check rely
			// on this.
			m_COSLoginControl = new Torvodex.Common.Controls.COSLoginControl();
			// Fill docking lets the inner control follow the panel's size.
			m_COSLoginControl.Dock = DockStyle.Fill;
			m_COSLoginControl.UsedByCom = true;
			pnlCOSLoginControl.Controls.Add(m_COSLoginControl);
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing ){
				if(components != null)
					components.Dispose();
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{ 
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(LoginControl));
			this.pnlCOSLoginControl = new System.Windows.Forms.Panel();
			this.SuspendLayout();
			// 
			// pnlCOSLoginControl
			// 
			this.pnlCOSLoginControl.AccessibleDescription = resources.GetString("pnlCOSLoginControl.AccessibleDescription");
			this.pnlCOSLoginControl.AccessibleName = resources.GetString("pnlCOSLoginControl.AccessibleName");
			this.pnlCOSLoginControl.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("pnlCOSLoginControl.Anchor")));
			this.pnlCOSLoginControl.AutoScroll = ((bool)(resources.GetObject("pnlCOSLoginControl.AutoScroll")));
			this.pnlCOSLoginControl.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("pnlCOSLoginControl.AutoScrollMargin")));
			this.pnlCOSLoginControl.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("pnlCOSLoginControl.AutoScrollMinSize")));
			this.pnlCOSLoginControl.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("pnlCOSLoginControl.BackgroundImage")));
			this.pnlCOSLoginControl.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("pnlCOSLoginControl.Dock")));
			this.pnlCOSLoginControl.Enabled = ((bool)(resources.GetObject("pnlCOSLoginControl.Enabled")));
			this.pnlCOSLoginControl.Font = ((System.Drawing.Font)(resources.GetObject("pnlCOSLoginControl.Font")));
			this.pnlCOSLoginControl.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("pnlCOSLoginControl.ImeMode")));
			this.pnlCOSLoginControl.Location = ((System.Drawing.Point)(resources.GetObject("pnlCOSLoginControl.Location")));
			this.pnlCOSLoginControl.Name = "pnlCOSLoginControl";
			this.pnlCOSLoginControl.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("pnlCOSLoginControl.RightToLeft")));
			this.pnlCOSLoginControl.Size = ((System.Drawing.Size)(resources.GetObject("pnlCOSLoginControl.Size")));
			this.pnlCOSLoginControl.TabIndex = ((int)(resources.GetObject("pnlCOSLoginControl.TabIndex")));
			this.pnlCOSLoginControl.Text = resources.GetString("pnlCOSLoginControl.Text");
			this.pnlCOSLoginControl.Visible = ((bool)(resources.GetObject("pnlCOSLoginControl.Visible")));
			// 
			// LoginControl
			// 
			this.AccessibleDescription = resources.GetString("$this.AccessibleDescription");
			this.AccessibleName = resources.GetString("$this.AccessibleName");
			this.AutoScroll = ((bool)(resources.GetObject("$this.AutoScroll")));
			this.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMargin")));
			this.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMinSize")));
			this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
			this.Controls.Add(this.pnlCOSLoginControl);
			this.Enabled = ((bool)(resources.GetObject("$this.Enabled")));
			this.Font = ((System.Drawing.Font)(resources.GetObject("$this.Font")));
			this.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("$this.ImeMode")));
			this.Location = ((System.Drawing.Point)(resources.GetObject("$this.Location")));
			this.Name = "LoginControl";
			this.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("$this.RightToLeft")));
			this.Size = ((System.Drawing.Size)(resources.GetObject("$this.Size")));
			this.ResumeLayout(false);		
		}
		#endregion

		/// <summary>
		/// This method is provided for setting an aplication context to the control. There's one impact concerning the functionality.
		/// </summary>
		/// <param name="applicationContext">
		/// Set the optional appliation context definition. It can contain also several application context definitions.
		/// If set the calculation of inherited permissions will take the application conditional permissions into account.
		/// The combination of 'app name=password' is defined by the applicase 'app name'. Invalid definitions are ignored.
		/// usage: 'app1 name=password;app2 name=password'
		/// </param> 
		[DispId(1610744224),
		Description("Set the optional appliation context definition. It can contain also several application context definitions." +
		"If set the calculation of inherited permissions will take the application conditional permissions into account." +
		"The combination of 'app name=password' is defined by the applicase 'app name'. Invalid definitions are ignored. " +
		"usage: 'app1 name=password;app2 name=password'")]
		public void InitializeApplicationContext(string applicationContext)
		{
			m_AppContext = applicationContext;
			// A null context is stored as empty, so Login never gets null from this field.
			if(m_AppContext == null){
				m_AppContext = string.Empty;
			}
		}

		/// <summary>
		/// gets or sets the bool parameter whether Dorveren SSO Auhentication provider will be the only one in the list of authentication types but only in case of that the Dorveren SSO provider has been registerred to the database.
		/// </summary>
		[DispId(1610744205),
		Description("gets or sets the bool parameter whether Dorveren SSO Auhentication provider will be the only one in the list of authentication types but only in case of that the Dorveren SSO provider has been registerred to the database.")]
		public bool ShowOnlyDorverenProviderIfRegisterred
		{
			get{
				return false;
			}
			set{
			}
		}

		/// <summary>
		/// Initialize the list of available authentication system providers by using repository name.
		/// </summary>
		/// <param name="repositoryName">The repository name</param>
		/// <param name="culture">culture info</param>
		[DispId(1610744174),
		Description("Initialize the list of available authentication system providers by using repository name.")]
		public void Initialize(string repositoryName, string culture)
		{
			m_RepositoryName = repositoryName;
			m_Culture = culture;
			
			if(m_COSLoginControl != null){
				// The using block disposes the authentication object only after the providers have
				// been handed to the inner control.
				using(AlnoLix.SSO.SSOAuthentication auth = new AlnoLix.SSO.SSOAuthentication(repositoryName)){
					Torvodex.Common.Tools.Authentication.COSLoginControlProviders providers = auth.GetCOSLoginControlProviders(culture);
					m_COSLoginControl.InitializeProviders(m_AuthenticationCredentials.Internal, providers);
				}
			}
		}

		/// <summary>
		/// Initialize the list of available authentication system providers by using connectionstring.
		/// </summary>
		/// <param name="ConnectionString">The database connection string</param>
		/// <param name="ProviderType">The database provider type.</param>
		/// <param name="culture">culture info</param>
		[DispId(1610744175),
		Description("Initialize the list of available authentication system providers by using connectionstring.")]
		public void InitializeDirect(string ConnectionString, AlnoLix_ComTree60.EDatabaseProviderType ProviderType, string culture)
		{
			m_ConnectionString = ConnectionString;
			m_Culture = culture;

			if (m_COSLoginControl != null)
			{
				AlnoLix.SSO.SSOAuthentication auth = null;
				Torvodex.Common.Tools.Authentication.COSLoginControlProviders providers;

				// Any other provider type leaves the provider list and m_DatabaseProviderType
				// unchanged, while m_ConnectionString is still stored.
				switch (ProviderType)
				{
					case AlnoLix_ComTree60.EDatabaseProviderType.SqlServer:
						m_DatabaseProviderType = AlnoLix.Tools.Configuration.DatabaseProviderType.SqlServer;

						using (auth = new AlnoLix.SSO.SSOAuthentication(ConnectionString, AlnoLix.Tools.Configuration.DatabaseProviderType.SqlServer))
						{
							providers = auth.COSLoginControlProviders;
							m_COSLoginControl.InitializeProviders(m_AuthenticationCredentials.Internal, providers);
						}
						break;

					case AlnoLix_ComTree60.EDatabaseProviderType.OracleThin:
						m_DatabaseProviderType = AlnoLix.Tools.Configuration.DatabaseProviderType.OracleThin;
						using (auth = new AlnoLix.SSO.SSOAuthentication(ConnectionString, AlnoLix.Tools.Configuration.DatabaseProviderType.OracleThin))
						{
							providers = auth.COSLoginControlProviders;
							m_COSLoginControl.InitializeProviders(m_AuthenticationCredentials.Internal, providers);
						}
						
						break;
				}
			}
		}

		/// <summary>
		/// Initialize only the build in basic authentication system.
		/// </summary>
		/// <param name="culture">culture info</param>
		[DispId(1610744176),
		Description("Initialize only the build in basic authentication system.")]
		public void InitializeCosProviderOnly(string culture)
		{
			m_Culture = culture;

			if(m_COSLoginControl != null){
				// No provider list is passed, which per the summary leaves only the built-in basic
				// authentication.
				m_COSLoginControl.InitializeProviders(m_AuthenticationCredentials.Internal, null);
			}
		}

		/// <summary>
		/// Save the current values of the user control to a copy of the AuthenticationCredentials object
		/// </summary>
		/// <returns>The authentication credential</returns>
		[DispId(1610744177),
		Description("Save the current values of the user control to a copy of the AuthenticationCredentials object")]
		public AuthenticationCredentials SaveValues(AuthenticationCredentials credentials)
		{
			if(m_COSLoginControl != null){
				// Values the user can edit (name, password, save-password flag, automatic login,
				// provider) come from the inner control. The rest comes from the given or held
				// credentials.
				Torvodex.Common.Tools.Authentication.AuthenticationCredentials authInternal = m_COSLoginControl.CurrentCredentials;
				AuthenticationCredentials searchCredentials = credentials;
				// With a null argument the held credentials are used. If LoadValues was never
				// called, that is null too and the next lines throw.
				if(searchCredentials == null){
					searchCredentials = this.m_AuthenticationCredentials;
				}
				
				// A new object is always returned. Neither the passed credentials nor the held
				// ones are modified.
				AuthenticationCredentials authPublic = new AuthenticationCredentials();
				authPublic.Initialize(searchCredentials.ApplicationName, searchCredentials.RepositoryName);
				authPublic.AuthenticationGroup = searchCredentials.AuthenticationGroup;
				authPublic.AutomaticLogin = authInternal.AutomaticLogin;
				authPublic.Password = authInternal.Password;
				authPublic.ProjectGuid = searchCredentials.ProjectGuid;
				authPublic.ProjectName = searchCredentials.ProjectName;
				authPublic.SavePassword = authInternal.SavePassword;
				authPublic.SsoProviderType = authInternal.SsoProviderType;
				authPublic.SubProjectGuid = searchCredentials.SubProjectGuid;
				authPublic.SubProjectName = searchCredentials.SubProjectName;
				authPublic.UserName = authInternal.UserName;

				return authPublic;
			}
			return null;
		}

		/// <summary>
		/// Load the last recently saved values
		/// </summary>
		/// <param name="credentials">The authentication credentials</param>
		[DispId(1610744178),
		Description("Load the last recently saved values")]
		public void LoadValues(AuthenticationCredentials credentials)
		{
			// The caller's object is kept by reference, so later changes the host makes to it are
			// seen by SaveValues(null).
			m_AuthenticationCredentials = credentials;
			if(m_COSLoginControl != null){
				// A null argument throws here, because the inner control always exists.
				m_COSLoginControl.InitializeProviders(credentials.Internal, null);
			}
		}

		/// <summary>
		/// Show a specific error message on the user name now.
		/// </summary>
		/// <param name="errorMessage">The error message to show.</param>
		[DispId(1610744179),
		Description("Show a specific error message on the user name now.")]
		public void ShowUserNameErrorProvider(string errorMessage)
		{
			if(m_COSLoginControl != null){
				m_COSLoginControl.ValidateAuthInfo();
			}
		}

		/// <summary>
		/// Clear all the error provider messages.
		/// </summary>
		[DispId(1610744180),
		Description("Clear all the error provider messages.")]
		public void ClearErrorProvider()
		{
			if(m_COSLoginControl != null){
				m_COSLoginControl.ValidateAuthInfo();
			}
		}

		/// <summary>
		/// A textual ticket is returnd, if the credentials are valid, other wise an exception will be thrown.
		/// </summary>
		/// <returns>The ticket stream.</returns>
		[DispId(1610744181),
		Description("A textual ticket is returnd, if the credentials are valid, other wise an exception will be thrown.")]
		public string CreateTicket()
		{
			AlnoLix.SSO.SSOAuthentication authentication = null;
			AuthenticationCredentials credentials = null;
			string ticket = string.Empty;
			string warning = string.Empty;
			bool UserMustChangePwd = false;
	
			try{
				if(m_COSLoginControl != null){
					// A repository name set by Initialize takes precedence. With neither a
					// repository name nor a connection string, no login happens and an empty
					// ticket is returned.
					if(m_RepositoryName != null){
						authentication = new AlnoLix.SSO.SSOAuthentication(this.m_RepositoryName);	
						authentication.Culture = this.m_Culture;
				
						//Create the credentials for login
						credentials = new AuthenticationCredentials();
						// The login uses the current entries of the inner control, not the held
						// credentials.
						credentials.Internal = m_COSLoginControl.CurrentCredentials;

						//Login the user
						ticket = authentication.Login(credentials.Internal, m_AppContext);
					}else if(m_ConnectionString != null){

						authentication = new AlnoLix.SSO.SSOAuthentication(m_ConnectionString, m_DatabaseProviderType);
						authentication.Culture = this.m_Culture;
				
						//Create the credentials for login
						credentials = new AuthenticationCredentials();
						credentials.Internal = m_COSLoginControl.CurrentCredentials;

						//Login the user
						ticket = authentication.Login(credentials.Internal, m_AppContext);
					}
				}
			}catch(AlnoLix.ServerLibrary.SSOSecurityValidatorException ex){
				// Only this exception type is handled. LoginValidator may still set the ticket
				// through ref. Any other exception reaches the caller after the finally block.
				AlnoLix.Controls.LoginValidator.Validate(ex, credentials.Internal, authentication, ref ticket, out warning, out UserMustChangePwd);
			}finally{
				// The finally block also runs when an exception propagates. The ticket is then
				// usually empty, so no warning is shown.
				if(ticket.Length>0){
					AlnoLix.Tools.SSO.AuthenticationTicket aticket = AlnoLix.Tools.SSO.TicketFormatter.Deserialize(ticket);

					// A warning appears only for a remaining lifetime of 5 or less, e.g. 3 shows
					// 3. Zero is shown as " < 1".
					if(aticket.PasswordLifeTime <= 5 && aticket.PasswordLifeTime < 99999){
						if(aticket.PasswordLifeTime == 0) {
							Torvodex.Common.Controls.CommonBox.ShowWarning(AlnoLix.Resource.Strings_Controls.Title_PasswordLifeTime, String.Format(AlnoLix.Resource.Strings_Controls.Sso_PasswordWillExpireLong, " < 1"));
						} else {
							Torvodex.Common.Controls.CommonBox.ShowWarning(AlnoLix.Resource.Strings_Controls.Title_PasswordLifeTime, String.Format(AlnoLix.Resource.Strings_Controls.Sso_PasswordWillExpireLong, aticket.PasswordLifeTime));
						}
					}
				}
				// Disposed here so that both the normal path and the exception path release the
				// authentication object.
				if(authentication != null){
					authentication.Dispose();
				}
			}
			return ticket;
		}

		/// <summary>
		/// Gets the distance, in pixels, between the left edge of the authentication control and the left edge of its container's client area.
		/// </summary>
		[DispId(1610744182),
		Description("Gets the distance, in pixels, between the left edge of the authentication control and the left edge of its container's client area.")]
		public int InputControlLeft
		{
			get{
				if(m_COSLoginControl != null){
					return m_COSLoginControl.InputControlLeft;
				}
				return 0;
			}
		}

		/// <summary>
		/// Gets the width, in pixels, of the authentication control.
		/// </summary>
		[DispId(1610744183),
		Description("Gets the width, in pixels, of the authentication control.")]
		public int InputControlWidth
		{
			get{
				if(m_COSLoginControl != null){
					return m_COSLoginControl.InputWidth;
				}
				return 0;
			}
		}

		/// <summary>
		/// The property returns true is a name is required for the selected authentication system.
		/// </summary>
		[DispId(1610744184),
		Description("The property returns true is a name is required for the selected authentication system.")]
		public bool IsUserNameRequired
		{
			get{
				// False when no inner control exists. Otherwise it follows the currently selected
				// provider.
				return (m_COSLoginControl != null && m_COSLoginControl.SelectedSsoProvider.EnableUserName);
			}
		}

		/// <summary>
		/// Gets or sets the maximum length of the user name field.
		/// </summary>
		[DispId(1610744185),
		Description("Gets or sets the maximum length of the user name field.")]
		public int NameMaximumLength
		{
			get{
				return 32767;
			}
			set{
			}
		}

		/// <summary>
		/// Gets or sets the maximum length of the password field.
		/// </summary>
		[DispId(1610744187),
		Description("Gets or sets the maximum length of the password field.")]
		public int PasswordMaximumLength
		{
			get{
				return 32767;
			}
			set{
			}
		}

		/// <summary>
		/// Gets or sets the user name.
		/// </summary>
		[DispId(1610744189),
		Description("Gets or sets the user name.")]
		public string UserName
		{
			get{
				if(m_COSLoginControl != null){
					return m_COSLoginControl.UserName;
				}
				return String.Empty;
			}
			set{
				if(m_COSLoginControl != null){
					m_COSLoginControl.UserName = value;
				}
			}
		}

		/// <summary>
		/// Gets or sets the password.
		/// </summary>
		[DispId(1610744191),
		Description("Gets or sets the password.")]
		public string Password
		{
			get{
				if(m_COSLoginControl != null){
					return m_COSLoginControl.Password;
				}
				return String.Empty;
			}
			set{
				if(m_COSLoginControl != null){
					m_COSLoginControl.Password = value;
				}
			}
		}

		/// <summary>
		/// Shows or hides the save password checkbox
		/// </summary>
		[DispId(1610744193),
		Description("Shows or hides the save password checkbox")]
		public bool ShowSavePassword
		{
			get{
				if(m_COSLoginControl != null){
					return m_COSLoginControl.ShowSavePassword;
				}
				return false;
			}
			set{
				if(m_COSLoginControl != null){
					m_COSLoginControl.ShowSavePassword = value;
				}
			}
		}

		/// <summary>
		/// Gets or sets the content of the show password checkbox
		/// </summary>
		[DispId(1610744195),
		Description("Gets or sets the content of the show password checkbox")]
		public bool SavePassword
		{
			get{
				if(m_COSLoginControl != null){
					return m_COSLoginControl.SavePassword;
				}
				return false;
			}
			set{
				if(m_COSLoginControl != null){
					m_COSLoginControl.SavePassword = value;
				}
			}
		}

		/// <summary>
		/// Gets or sets the current selected authentication system.
		/// </summary>
		[DispId(1610744197),
		Description("Gets or sets the current selected authentication system.")]
		public Guid ProviderType
		{
			get{
				if(m_COSLoginControl != null){
					return m_COSLoginControl.SelectedSsoProvider.ProviderType;
				}
				return System.Guid.Empty;
			}
			set{
			}
		}


		/// <summary>
		/// Gets or sets the current selected authentication system id by string guid.
		/// </summary>
		[DispId(1610744199),
		Description("Gets or sets the current selected authentication system id by string guid.")]
		public string ProviderID
		{
			//this is a workaround for vb.net, that has many problems with guids
			get{
				if(m_COSLoginControl != null){
					// The GUID is returned in the default "D" format without braces.
					return m_COSLoginControl.SelectedSsoProvider.ProviderType.ToString();
				}
				return System.Guid.Empty.ToString();
			}
			//not really a readonly property, but until now not needed
			set{
				
			}
		}

		/// <summary>
		/// Gets the diplay name of the current selected authentication system provider
		/// </summary>
		[DispId(1610744201),
		Description("Gets the diplay name of the current selected authentication system provider")]
		public string ProviderDisplayName
		{
			get{
				if(m_COSLoginControl != null){
					return m_COSLoginControl.SelectedSsoProvider.Name;
				}
				return  string.Empty;
			}
		}

		/// <summary>
		/// Set the Focus to the FirstControl inside the LoginControl
		/// </summary>
		[DispId(1610744202),
		Description("Set the Focus to the FirstControl inside the LoginControl")]
		public void FocusFirstControl()
		{
			// No null check is needed, because the constructor always creates the inner control.
			m_COSLoginControl.FocusFirstControl();
		}

		/// <summary>
		/// Set the Focus to the LastControl inside the LoginControl
		/// </summary>
		[DispId(1610744203),
		Description("Set the Focus to the LastControl inside the LoginControl")]
		public void FocusLastControl()
		{
			m_COSLoginControl.FocusLastControl();
		}

		/// <summary>
		/// Shows the AccessKeys of the Controls
		/// </summary>
		[DispId(1610744204),
		Description("Shows the AccessKeys of the Controls")]
		public void ShowAccessKeys()
		{
			if(!m_AccessKeysShown){
				// Focus moves into the inner control first, so the simulated Alt keystroke applies
				// to its controls.
				m_COSLoginControl.FocusFirstControl();

				// Pressing and releasing Alt alone makes Windows draw the access-key underlines.
				Torvodex.Common.Tools.SendManualInput input = new Torvodex.Common.Tools.SendManualInput();
				//Alt (hold down)
				input.SendKeystroke((byte)0xA5, 0, true, false);
				//Alt (release)
				input.SendKeystroke((byte)0xA5, 0, false, false);	
				m_AccessKeysShown = true;
			}
		}
	}
}
