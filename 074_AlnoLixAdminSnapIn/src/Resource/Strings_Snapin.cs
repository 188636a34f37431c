// Missing from the tree: the administration snap-in's texts (resource classes of AlnoLix.Resource).
namespace AlnoLix.Resource
{
	/// <summary>Names of the database kinds a repository can live on.</summary>
	public static class Strings
	{
		/// <summary>
		/// Display names of the two database kinds. They are constants, so they are compiled into
		/// the code that uses them.
		/// </summary>
		public const string SQLServer = "SQL Server";
		public const string Oracle = "Oracle";
	}

	/// <summary>Texts of the snap-in's nodes and lists.</summary>
	public static class Strings_Snapin
	{
		/// <summary>
		/// Texts with {0} take the registration's name through string.Format or RFormat. For
		/// example, Error_DeleteRegistration with "Main" gives "The registration 'Main' could not
		/// be removed."
		/// </summary>
		public const string Error_DeleteRegistration = "The registration '{0}' could not be removed.";
		public const string Error_EditRegistrationApplications = "The applications of registration '{0}' could not be saved.";
		public const string Error_EditRegistrationDefault = "The default settings of registration '{0}' could not be saved.";
		/// <summary>
		/// This one has no placeholder and is shown as it stands.
		/// </summary>
		public const string Error_ListRegistrations = "The repository registrations could not be listed.";
		public const string Error_ReadingRegistrationAttributes = "The attributes of registration '{0}' could not be read.";
		/// <summary>
		/// Labels and menu texts carry no placeholders and are used verbatim as captions.
		/// </summary>
		public const string Label_All = "All";
		public const string Label_Applications = "Applications";
		public const string Label_Authentications = "Authentication";
		public const string Label_Custom = "Custom";
		public const string Label_DefaultRepository = "Default";
		public const string Label_NotAvailable = "not available";
		public const string Label_Repository = "Repository";
		public const string Label_Tenant = "Tenant";
		public const string MenuText_AddRepositoryRegistration = "Add repository registration";
		public const string MenuText_EditRepositoryRegistration = "Edit repository registration";
		public const string MenuText_Refresh = "Refresh";
		public const string MenuText_RemoveRepositoryRegistration = "Remove repository registration";
		/// <summary>
		/// Confirmation text, formatted with the registration's name in the same way as the error
		/// texts above.
		/// </summary>
		public const string Question_DeleteRepository = "Remove the registration '{0}'?";
	}

	/// <summary>Texts of the snap-in's forms.</summary>
	public static class Strings_Snapin_Forms
	{
		/// <summary>
		/// Texts of the registration form's checks and questions. Only the two "could not be
		/// reached" texts and the disconnect question take an argument.
		/// </summary>
		public const string Error_ComputerNameCannotBeEmpty = "The computer name must not be empty.";
		/// <summary>
		/// In a C# literal "\n" is already a line break, so {0} ends the first line and the
		/// question stands alone on the second. No escape needs replacing, unlike the texts
		/// StringResource holds.
		/// </summary>
		public const string Error_CosRegistrationFailedModifyAnway = "The repository could not be reached: {0}\nSave the changes anyway?";
		public const string Error_CosRegistrationFailedRegisterAnway = "The repository could not be reached: {0}\nRegister it anyway?";
		public const string Error_PrimaryConnectionMissing = "The primary connection is missing.";
		public const string Error_PrimaryConnectionNotValidOrNotReachable = "The primary connection is not valid or the database can't be reached.";
		public const string Error_RegistrationNameAlreadyExists = "A registration with this name already exists.";
		public const string Error_RegistrationNameCannotBeEmpty = "The registration name must not be empty.";
		/// <summary>
		/// Labels of the catalog, project and connection choices, used without arguments.
		/// </summary>
		public const string Label_AllCatalogs = "All catalogs";
		public const string Label_AllProjects = "All projects";
		public const string Label_PrimaryConnection = "Primary connection";
		public const string Label_SecondaryConnections = "Secondary connections";
		public const string Question_ConnectionInfoChangedWantToConnect = "The connection information changed. Disconnect and connect again?";
		/// <summary>
		/// {0} ends the first line, and the question to go on follows on a line of its own.
		/// </summary>
		public const string Question_DisconnectFailedBecauseOfErrorShowContinueAnyway = "Disconnecting failed: {0}\nContinue anyway?";
	}
}
