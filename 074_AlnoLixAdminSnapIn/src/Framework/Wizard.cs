// Missing from the tree: the snap-in's wizard framework that the COS creation and registration
// wizard pages implement. The wizard (the console's part, see example/) asks the shown page for
// IsValid, then for NextPage or PreviousPage, and hands the page's Result to the next page's
// Initialize.
using AlnoLix.ServerAPI.Administration;
using AlnoLix.ServerLibrary;

namespace AlnoLix.Admin.SnapIn
{
	/// <summary>The pages of the repository (COS) creation and registration wizards.</summary>
	public enum WizardPage
	{
		SqlDatabaseName,
		SqlSelectDatabaseFile,
		COSAuthentication,
		COSLogonInformation,
		OracleConnection,
		OracleConnectionOptions
	}

	/// <summary>What the SQL Server database is created from.</summary>
	public enum SQLFileType
	{
		Script,
		MDF
	}

	/// <summary>One page of a wizard.</summary>
	public interface IWizardPage
	{
		bool IsValid { get; }
		WizardPage PreviousPage { get; }
		WizardPage NextPage { get; }
		bool IsLastPage { get; }
		void Initialize(WizardResult wizardResult);
		WizardResult Result { get; }
	}

	/// <summary>The values the pages of one wizard run collect and hand on.</summary>
	public class WizardResult
	{
		public ISqlServerAdministration ISQLAdmin { get; set; }
		public IOracleServerAdministration IOracleAdmin { get; set; }
		public DWCoreConnectionStringBuilderBase ConnectionString { get; set; }
		public bool DatabaseNew { get; set; }
		public SQLFileType SQLFileType { get; set; }
		public string SQLScriptFile { get; set; }
		public string SQLMdfFile { get; set; }
		public bool UseDefaultSqlFile { get; set; }
		public bool BeforeSqlFilePage { get; set; }
	}
}
