/*
 * Holds the English exception texts as compile-time constants: Strings_Exceptions carries the
 * error statements, several of them composite-format patterns with numbered placeholders, and
 * Messages carries the advice shown to the user beside them. Because these are public const
 * fields, each value is copied into every assembly that uses it when that assembly is built, so a
 * changed text only appears after the users are rebuilt. A text with placeholders must go through
 * string.Format with at least highest index plus one arguments, or formatting throws
 * FormatException.
 */
namespace AlnoLix.Resource
{
	/// <summary>
	/// Exception texts of the core library and the repository tree.
	/// </summary>
	public static class Strings_Exceptions
	{
		public const string Exp_DWCoreToolsCommonObjectStoreAlreadyExistException = "A repository registration with this name already exists.";
		public const string Exp_DWCoreToolsConfigurationBadLogFilterMatchException = "A log filter may hold only numbers, '-', '*' and ';'.";
		public const string Exp_DWCoreToolsConfigurationBadLogFilterValueException = "The log filter value is empty or out of range.";
		public const string Exp_DWCoreToolsConfigurationEmptyConnectionStringException = "The connection string is empty.";
		/// <summary>
		/// {0} takes the rejected ID text, so one argument is enough.
		/// </summary>
		public const string Exp_DWCoreToolsConfigurationFilterIDInvalidException = "The log filter ID '{0}' is invalid.";
		public const string Exp_DWCoreToolsConfigurationFilterIDOverflowException = "A log filter ID is too large.";
		public const string Exp_DWCoreToolsConfigurationInvalidName = "The name must not be empty.";
		public const string Exp_DWCoreToolsInvalidComputerForLogServiceException = "The computer name of the log service is empty.";
		/// <summary>
		/// {0} is the lower and {1} the upper bound in MB, e.g. formatting with 1 and 100 gives
		/// "The maximum file size must lie between 1 and 100 MB."
		/// </summary>
		public const string Exp_DWCoreToolsInvalidMaximumFileSizeException = "The maximum file size must lie between {0} and {1} MB.";
		/// <summary>
		/// The bounds are written into the text rather than passed as arguments; a different
		/// accepted range needs this text and Mgs_DWCoreToolsInvalidPortNumberException changed
		/// together.
		/// </summary>
		public const string Exp_DWCoreToolsInvalidPortNumberException = "The port number must lie between 1 and 65535.";
		public const string Exp_DWCoreToolsInvalidRegistryAccessException = "The registry could not be accessed.";
		public const string Exp_InvalidConfigurationVersionException = "The configuration file has an unknown version.";
		public const string Exp_InvalidFileOrPathNameException = "The file or path name is invalid.";
		/// <summary>
		/// Same pattern as the file size text, without a unit: {0} is the lowest and {1} the
		/// highest allowed count.
		/// </summary>
		public const string Exp_InvalidMaximumFileCountException = "The maximum file count must lie between {0} and {1}.";
		public const string Exp_InvalidServiceUrlException = "The service URL is invalid.";
		public const string Exp_ReadonlyConfigurationException = "The configuration is read-only.";
		public const string Exp_ValueIsNullOrEmptyException = "The value must not be null or empty.";

		/// <summary>
		/// {0} stands before the quoted name {1}, and {2} ends the sentence, e.g. formatting with
		/// "Cube", "Sales", "bob" gives "Cube 'Sales' is checked out by bob."
		/// </summary>
		public const string Exp_Tree_CheckedOutByAnotherUserException = "{0} '{1}' is checked out by {2}.";
		public const string Exp_Tree_MemberDoesNotExistOrIsNotAccessibleException = "{0} '{1}' does not exist or is not accessible.";
		public const string Exp_Tree_DeletedMemberStillReferencedException = "{0} '{1}' is deleted but still referenced.";
		public const string Exp_Tree_MemberIsNotCheckedOutException = "{0} '{1}' is not checked out.";
		/// <summary>
		/// These three texts have no placeholders; the suffix after the exception name tells which
		/// inconsistent property is meant.
		/// </summary>
		public const string Exp_Tree_InconsistentMemberPropertyException_ID = "The ID is inconsistent.";
		public const string Exp_Tree_InconsistentMemberPropertyException_Root = "The root is inconsistent.";
		public const string Exp_Tree_InconsistentMemberPropertyException_Name = "The name is inconsistent.";
		public const string Exp_Tree_MemberAlreadyDeletedException = "{0} '{1}' is already deleted.";
		/// <summary>
		/// Only one placeholder here, while the checkout variant below takes two, so the two
		/// read-only texts need different argument counts.
		/// </summary>
		public const string Exp_Tree_CollectionIsReadOnlyException_Add = "No {0} can be added to a read-only collection.";
		public const string Exp_Tree_CollectionIsReadOnlyException_Checkout = "{0} '{1}' of a read-only collection can't be checked out.";
		public const string Exp_Tree_ClassFactoryAlreadySetException = "The class factory {0} is already set.";
		public const string Exp_Tree_ClassFactoryAlreadyUsedException = "The class factory {0} is already in use.";
		public const string Exp_Tree_NotLoggedInException = "Not logged in.";
		/// <summary>
		/// {2} comes first in the sentence, yet arguments still go by index: formatting with
		/// "Cube", "Sales", "Description" gives "Property Description of Cube 'Sales' is empty."
		/// </summary>
		public const string Exp_Tree_EmptyMemberPropertyException = "Property {2} of {0} '{1}' is empty.";
		public const string Exp_Tree_InvalidDatabaseProviderTypeException = "The database provider type is invalid.";
	}

	/// <summary>
	/// Texts shown to the user for the core library's exceptions.
	/// </summary>
	public static class Messages
	{
		/// <summary>
		/// None of the Messages texts holds a placeholder, so each can be shown as it stands
		/// without string.Format.
		/// </summary>
		public const string Mgs_DWCoreToolsCommonObjectStoreAlreadyExistException = "Choose another name for the repository registration.";
		public const string Mgs_DWCoreToolsCommonObjectStoreDatabaseException = "The repository database reported an error.";
		public const string Mgs_DWCoreToolsCommonObjectStoreException = "The repository reported an error.";
		/// <summary>
		/// Describes the filter syntax the configuration tests use, e.g. "202-204;7;*" for IDs 202
		/// to 204, ID 7, and '*' for all.
		/// </summary>
		public const string Mgs_DWCoreToolsConfigurationBadLogFilterMatchException = "Enter IDs as numbers or ranges (from-to), separated by ';', or '*' for all.";
		public const string Mgs_DWCoreToolsConfigurationBadLogFilterValueException = "Enter a valid log filter.";
		public const string Mgs_DWCoreToolsConfigurationCommonObjectStoreConfigurationException = "The configuration could not be used.";
		public const string Mgs_DWCoreToolsConfigurationEmptyConnectionStringException = "Enter a connection string.";
		public const string Mgs_DWCoreToolsConfigurationFilterIDInvalidException = "Enter IDs as numbers or ranges (from-to).";
		public const string Mgs_DWCoreToolsConfigurationFilterIDOverflowException = "Enter smaller IDs.";
		public const string Mgs_DWCoreToolsConfigurationInvalidNameException = "Enter a name.";
		public const string Mgs_DWCoreToolsInvalidComputerForLogServiceException = "Enter the computer of the log service.";
		public const string Mgs_DWCoreToolsInvalidConfigurationVersionException = "The configuration was written by a newer version.";
		public const string Mgs_DWCoreToolsInvalidFileOrPathNameException = "Enter a valid file or path name.";
		public const string Mgs_DWCoreToolsInvalidMaximumFileCountException = "Enter a file count within the range.";
		public const string Mgs_DWCoreToolsInvalidMaximumFileSizeException = "Enter a file size within the range.";
		public const string Mgs_DWCoreToolsInvalidPortNumberException = "Enter a port number between 1 and 65535.";
		public const string Mgs_DWCoreToolsInvalidRegistryAccessException = "Check your rights on the registry.";
		public const string Mgs_DWCoreToolsInvalidServiceUrlException = "Enter a valid service URL.";
		/// <summary>
		/// Matches the configuration tests, where Save on the result of Merge throws
		/// ReadonlyConfigurationException.
		/// </summary>
		public const string Mgs_DWCoreToolsReadonlyConfigurationException = "A merged configuration can't be saved.";
		public const string Mgs_DWCoreToolsValueIsNullOrEmptyException = "Enter a value.";
	}
}
