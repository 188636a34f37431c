/*
 * Tests for two wizard pages, each hosted on its own in a visible form: the SQL Server database
 * file page and the Oracle connection options page. Show places a page in the host, initializes it
 * with a WizardResult, and returns its IWizardPage view, whose IsValid, NextPage, PreviousPage and
 * Result the tests check. A stub SQL Server administration supplies the host name, so the SQL page
 * tests need no database server. The Oracle test expects nothing to answer at its data source, so
 * that the connection check fails.
 */
using System;
using System.IO;
using System.Net;
using System.Windows.Forms;
using AlnoLix.Admin.SnapIn.CosCreationWizard;
using AlnoLix.Admin.SnapIn.CosRegistrationWizard;
using AlnoLix.ServerAPI.Administration;
using AlnoLix.ServerLibrary;
using AlnoLix.Tools.Configuration;
using NUnit.Framework;

namespace AlnoLix.Admin.SnapIn.Tests
{
	[TestFixture]
	public class WizardTests
	{
		/// <summary>The SQL Server the creation wizard connected to (no SQL Server runs here).</summary>
		private sealed class SqlServer : ISqlServerAdministration
		{
			/// <summary>
			/// Only the host name carries data; Init and Close do nothing.
			/// </summary>
			public string Host;
			public void Init(string databaseName) { }
			public string HostName { get { return Host; } }
			public void Close() { }
		}

		private static IWizardPage Show(UserControl page, Form host, WizardResult result)
		{
			// Clearing first leaves one page in the host at a time, and Initialize runs only after
			// the page is part of the form.
			host.Controls.Clear();
			host.Controls.Add(page);
			IWizardPage wizardPage = (IWizardPage)page;
			wizardPage.Initialize(result);
			return wizardPage;
		}

		[Test]
		public void TheSqlFilePageStepsOnOnlyWithAnExistingFile()
		{
			// GetTempFileName creates a real empty file, so mdf exists, while the ".missing" path
			// built from it does not.
			string mdf = Path.GetTempFileName();
			using (Form host = new Form())
			{
				host.Show();
				WizardResult result = new WizardResult
				{
					ISQLAdmin = new SqlServer { Host = Dns.GetHostName() },
					DatabaseNew = true,
					SQLFileType = SQLFileType.MDF,
					SQLMdfFile = mdf + ".missing"
				};
				IWizardPage page = Show(new SqlSelectDatabaseFilePage(), host, result);
				// With the missing file the page still counts as valid, but its next page is
				// itself, so the wizard stays put. With the real file it moves on to
				// COSAuthentication.
				Assert.That(page.IsValid, Is.True);
				Assert.That(page.NextPage, Is.EqualTo(WizardPage.SqlSelectDatabaseFile));

				result.SQLMdfFile = mdf;
				page = Show(new SqlSelectDatabaseFilePage(), host, result);
				Assert.That(page.NextPage, Is.EqualTo(WizardPage.COSAuthentication));
				Assert.That(page.Result.SQLFileType, Is.EqualTo(SQLFileType.MDF));
				Assert.That(page.Result.SQLMdfFile, Is.EqualTo(mdf));
				Assert.That(page.PreviousPage, Is.EqualTo(WizardPage.SqlDatabaseName));
				Assert.That(result.BeforeSqlFilePage, Is.True);
			}
			File.Delete(mdf);
		}

		[Test]
		public void AnUpgradeTakesTheScript()
		{
			using (Form host = new Form())
			{
				host.Show();
				// An existing database with an MDF choice is expected to come back switched to
				// Script, with the environment's initialize script as the file.
				WizardResult result = new WizardResult
				{
					ISQLAdmin = new SqlServer { Host = Dns.GetHostName() },
					DatabaseNew = false,
					SQLFileType = SQLFileType.MDF
				};
				IWizardPage page = Show(new SqlSelectDatabaseFilePage(), host, result);
				Assert.That(page.Result.SQLFileType, Is.EqualTo(SQLFileType.Script));
				Assert.That(page.Result.SQLScriptFile, Is.EqualTo(SnapinEnvironment.Singleton.SqlServerInitializeScriptFile));
			}
		}

		[Test]
		public void ANewDatabaseOnAnotherHostTakesTheScript()
		{
			using (Form host = new Form())
			{
				host.Show();
				// The "other-" prefix keeps the name from ever equalling the local host name, and
				// the test expects Script even for a new database.
				WizardResult result = new WizardResult
				{
					ISQLAdmin = new SqlServer { Host = "other-" + Dns.GetHostName() },
					DatabaseNew = true,
					SQLFileType = SQLFileType.MDF
				};
				IWizardPage page = Show(new SqlSelectDatabaseFilePage(), host, result);
				Assert.That(page.Result.SQLFileType, Is.EqualTo(SQLFileType.Script));
			}
		}

		[Test]
		public void TheOracleOptionsPageStaysWhenTheServerCannotBeReached()
		{
			using (Form host = new Form())
			{
				host.Show();
				WizardResult result = new WizardResult
				{
					ConnectionString = DatabaseConnectionStringBuilder.GetDataBaseConnectionStringBuilder(
						"Data Source=127.0.0.1:1521/ORCL;User ID=scott;Password=tiger", DatabaseProviderType.OracleODP)
				};
				// PreviousPage and NextPage are checked before IsValid, which is the step that
				// tries the connection.
				IWizardPage page = Show(new OracleConnectionOptionsPage(), host, result);
				Assert.That(page.PreviousPage, Is.EqualTo(WizardPage.OracleConnection));
				Assert.That(page.NextPage, Is.EqualTo(WizardPage.COSLogonInformation));
				// IsValid tries the connection and the failure raises a dialog, which the timer
				// closes so the test does not block. Afterwards the test expects no Oracle
				// administration to be kept in the result.
				using (Timer dismiss = SnapInSetup.DismissDialogs(host))
				{
					Assert.That(page.IsValid, Is.False);
					dismiss.Stop();
				}
				Assert.That(result.IOracleAdmin, Is.Null);
			}
		}
	}
}
