// Example: the console's part for the repository administration snap-in. It shows the repository
// registrations of the machine configuration, opens the registration form, and runs the pages of
// the repository creation wizard (SQL Server) and of the registration wizard (Oracle) in order.
// Usage: AdminConsole.exe [SQL Server connection string] [Oracle connection string]
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using AlnoLix.Admin.SnapIn.CosCreationWizard;
using AlnoLix.Admin.SnapIn.CosRegistrationWizard;
using AlnoLix.Admin.SnapIn.User_Controls;
using AlnoLix.ServerAPI.Administration;
using AlnoLix.ServerLibrary;
using AlnoLix.Tools.Configuration;
using Microsoft.ManagementConsole;

namespace AlnoLix.Admin.SnapIn.Example
{
	internal static class Program
	{
		[STAThread]
		private static void Main(string[] args)
		{
			// Without arguments, local default connection strings are used for both wizards.
			string sqlServer = args.Length > 0 ? args[0] : "Data Source=127.0.0.1;Integrated Security=true";
			string oracle = args.Length > 1 ? args[1] : "Data Source=127.0.0.1:1521/ORCL;User ID=scott;Password=tiger";
			Application.EnableVisualStyles();

			// The machine configuration is the one listed and the one the registration form opens
			// with.
			IRepositoryConfiguration machine = DWCoreConfiguration.Singleton.MachineConfiguration;
			MmcConsole console = new MmcConsole(SnapinEnvironment.Singleton.ProductName);
			ManageRepositoryRegistrations registrations = new ManageRepositoryRegistrations();
			console.ShowView(registrations);
			// The list reaches its scope nodes through this node chain, built fresh here.
			registrations.LoadRepositories(machine, new ManageRegistrationsNode(new RootNode()));

			// The list is refreshed only when the form closes with OK.
			console.AddAction("New repository registration...", () =>
			{
				using (frmCosRegistration form = new frmCosRegistration(FormMode.Create, machine))
					if (form.ShowDialog(console) == DialogResult.OK)
						registrations.RefreshRegistrations(true);
			});
			console.AddAction("Create repository (SQL Server)...", () =>
			{
				// The SQL Server run starts from an OleDB connection string builder and an
				// administration object cast to the SQL Server interface.
				DWCoreConnectionStringBuilderBase cs = DatabaseConnectionStringBuilder.GetDataBaseConnectionStringBuilder(sqlServer, DatabaseProviderType.OleDB);
				WizardResult result = new WizardResult
				{
					ConnectionString = cs,
					ISQLAdmin = (ISqlServerAdministration)AlnoLix.ServerLibrary.Administration.DatabaseAdministration(cs, DatabaseProviderType.OleDB, string.Empty),
					DatabaseNew = true
				};
				// Each run has just one page, so whichever page it names next ends the run with a
				// message.
				Run(console, new Dictionary<WizardPage, UserControl> { { WizardPage.SqlSelectDatabaseFile, new SqlSelectDatabaseFilePage() } },
					WizardPage.SqlSelectDatabaseFile, result);
			});
			console.AddAction("Register repository (Oracle)...", () =>
			{
				WizardResult result = new WizardResult
				{
					ConnectionString = DatabaseConnectionStringBuilder.GetDataBaseConnectionStringBuilder(oracle, DatabaseProviderType.OracleODP)
				};
				Run(console, new Dictionary<WizardPage, UserControl> { { WizardPage.OracleConnectionOptions, new OracleConnectionOptionsPage() } },
					WizardPage.OracleConnectionOptions, result);
			});
			Application.Run(console);
		}

		/// <summary>
		/// Shows the pages in the order they name: Next asks the page whether it is valid and which
		/// page follows; a page that is not part of this run ends it.
		/// </summary>
		private static void Run(IWin32Window owner, Dictionary<WizardPage, UserControl> pages, WizardPage start, WizardResult result)
		{
			// The wizard's title is the start page's name, which go also uses as its message box
			// caption.
			using (Form wizard = new Form { Text = start.ToString(), Width = 640, Height = 480 })
			{
				Panel body = new Panel { Dock = DockStyle.Fill };
				// Right-to-left flow puts the first button added, Next, at the far right.
				FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, Height = 36 };
				Button next = new Button { Text = "Next >" };
				Button back = new Button { Text = "< Back" };
				buttons.Controls.Add(next);
				buttons.Controls.Add(back);
				// The Fill panel goes in before the bottom strip, so the strip claims its space
				// first and the panel takes what is left.
				wizard.Controls.Add(body);
				wizard.Controls.Add(buttons);
				// show and both button handlers share current through their closures.
				WizardPage current = start;
				Action<WizardPage> show = id =>
				{
					try
					{
						// current is set before the lookup, so it names the page even if showing
						// it fails.
						current = id;
						body.Controls.Clear();
						UserControl control = pages[id];
						control.Dock = DockStyle.Fill;
						body.Controls.Add(control);
						((IWizardPage)control).Initialize(result);
					}
					catch (Exception ex)
					{
						// Any failure, from a page missing in the dictionary to an error in
						// Initialize, is reported and closes the wizard.
						SnapinEnvironment.Singleton.Messages.Error(ex);
						wizard.Close();
					}
				};
				Action<WizardPage> go = id =>
				{
					// A page outside this run ends it, naming the page that would have followed.
					if (pages.ContainsKey(id)) show(id);
					else
					{
						MessageBox.Show(wizard, "Next page: " + id, wizard.Text);
						wizard.Close();
					}
				};
				next.Click += (s, e) =>
				{
					IWizardPage page = (IWizardPage)pages[current];
					// An invalid page keeps the user where they are.
					if (!page.IsValid) return;
					WizardPage following = page.NextPage;
					// result is replaced with the page's output before moving, so the next page's
					// Initialize receives it.
					result = page.Result;
					// A NextPage equal to the current page leaves the page in place.
					if (following != current) go(following);
				};
				// Back follows the same rule, so a previous page outside the run ends it.
				back.Click += (s, e) => go(((IWizardPage)pages[current]).PreviousPage);
				// The first page is shown only once the dialog is up, so an error there can close
				// a visible form.
				wizard.Shown += (s, e) => show(start);
				wizard.ShowDialog(owner);
			}
		}
	}
}
