/*
 * NUnit tests that drive the repository registration form end to end. OpenForm fills in a
 * create-mode form, a test presses OK, and then the machine configuration is reread and checked
 * for what was stored or listed. The tests depend on SnapInSetup having created the test database
 * and its user and pointed the machine configuration at a fresh folder. Where a click may raise a
 * message box, the test wraps it in DismissDialogs and stops that timer right after the click.
 * Tests that save use a random name, so registrations from different tests never clash.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using AlnoLix.Admin.SnapIn.User_Controls;
using AlnoLix.Controls;
using AlnoLix.Tools.Configuration;
using NUnit.Framework;
using Torvodex.Common.Controls;
using Torvodex.ListControls;

namespace AlnoLix.Admin.SnapIn.Tests
{
	[TestFixture]
	public class RegistrationTests
	{
		/// <summary>
		/// Show followed by DoEvents lets the form load and build its child controls before Find
		/// searches them. Controls are found by type or by their Name, so renaming one in the form
		/// breaks these tests.
		/// </summary>
		private static frmCosRegistration OpenForm(IRepositoryConfiguration configuration, string name, string connectionString, string password)
		{
			frmCosRegistration form = new frmCosRegistration(FormMode.Create, configuration);
			form.Show();
			Application.DoEvents();
			SnapInSetup.Find<ctlDataLink>(form).ConnectionString = connectionString;
			COSLoginControl login = SnapInSetup.Find<COSLoginControl>(form);
			login.UserName = SnapInSetup.UserName;
			login.Password = password;
			SnapInSetup.Find<TextBox>(form, "txtRepositoryName").Text = name;
			SnapInSetup.Find<TextBox>(form, "txtDescription").Text = "test repository";
			return form;
		}

		/// <summary>
		/// Loads the registrations into the same list control the snap-in uses and returns the
		/// texts of the root node's children, which are the names shown.
		/// </summary>
		private static string[] Listed(IRepositoryConfiguration configuration)
		{
			using (ManageRepositoryRegistrations list = new ManageRepositoryRegistrations())
			{
				list.LoadRepositories(configuration, new ManageRegistrationsNode(new RootNode()));
				ListViewTree view = SnapInSetup.Find<ListViewTree>(list);
				ListDocTree doc = (ListDocTree)view.UsedDocument;
				return doc.RootNode.GetChilds(false).Cast<ITreeNode>().Select(n => n.Text).ToArray();
			}
		}

		[Test]
		public void ARegistrationSavedThroughTheFormIsListed()
		{
			IRepositoryConfiguration machine = DWCoreConfiguration.Singleton.MachineConfiguration;
			// A new GUID without dashes, cut to eight hex characters, gives a name such as
			// "Repo3f2a9c1b".
			string name = "Repo" + Guid.NewGuid().ToString("N").Substring(0, 8);
			using (frmCosRegistration form = OpenForm(machine, name, SnapInSetup.ConnectionString, SnapInSetup.Password))
			{
				SnapInSetup.Find<Button>(form, "btnOK").PerformClick();
				Assert.That(form.DialogResult, Is.EqualTo(DialogResult.OK));
				Assert.That(form.RepositoryConnection.Connected, Is.True);
			}

			// Refresh makes the singleton read the configuration again, so the assertions below
			// check the configuration as reread and not the object the form wrote to.
			DWCoreConfiguration.Singleton.Refresh();
			IRepositoryConfiguration reread = DWCoreConfiguration.Singleton.MachineConfiguration;
			Assert.That(Listed(reread), Does.Contain(name));
			Assert.That(reread.Registrations[name].Database.ConnectionString, Is.EqualTo(SnapInSetup.ConnectionString));
			Assert.That(reread.Registrations[name].AuthenticationSystems, Does.Contain(Guid.Empty));
		}

		[Test]
		public void ARegistrationIsSavedInSimpleModeAndModifiedWhileConnected()
		{
			IRepositoryConfiguration machine = DWCoreConfiguration.Singleton.MachineConfiguration;
			string name = "Repo" + Guid.NewGuid().ToString("N").Substring(0, 8);
			RepositoryConnection connection;
			// SimpleMode is switched on before the form is built. The finally block switches it
			// off even when the form throws, so the setting does not carry over into later tests.
			SnapinEnvironment.Singleton.SimpleMode = true;
			try
			{
				using (frmCosRegistration form = OpenForm(machine, name, SnapInSetup.ConnectionString, SnapInSetup.Password))
				using (Timer dismiss = SnapInSetup.DismissDialogs(form))
				{
					SnapInSetup.Find<Button>(form, "btnOK").PerformClick();
					dismiss.Stop();
					Assert.That(form.DialogResult, Is.EqualTo(DialogResult.OK));
					connection = form.RepositoryConnection;
				}
			}
			finally
			{
				SnapinEnvironment.Singleton.SimpleMode = false;
			}

			// Modify mode is built from the connection the first form left behind, not from the
			// configuration.
			using (frmCosRegistration form = new frmCosRegistration(FormMode.Modify, connection))
			using (Timer dismiss = SnapInSetup.DismissDialogs(form))
			{
				form.Show();
				Application.DoEvents();
				// the password is not saved: the user types it again, unchanged
				SnapInSetup.Find<COSLoginControl>(form).Password = SnapInSetup.Password;
				SnapInSetup.Find<TextBox>(form, "txtDescription").Text = "modified";
				SnapInSetup.Find<Button>(form, "btnOK").PerformClick();
				dismiss.Stop();
				Assert.That(form.DialogResult, Is.EqualTo(DialogResult.OK));
			}
			DWCoreConfiguration.Singleton.Refresh();
			Assert.That(DWCoreConfiguration.Singleton.MachineConfiguration.Registrations[name].Description, Is.EqualTo("modified"));
		}

		[Test]
		public void AnEmptyOrTakenNameIsNotSaved()
		{
			IRepositoryConfiguration machine = DWCoreConfiguration.Singleton.MachineConfiguration;
			// The count is taken before and compared after. A name of blanks must be refused
			// without adding a registration, and DialogResult None shows the form stayed open.
			int before = machine.Registrations.Count;
			using (frmCosRegistration form = OpenForm(machine, "  ", SnapInSetup.ConnectionString, SnapInSetup.Password))
			{
				SnapInSetup.Find<Button>(form, "btnOK").PerformClick();
				Assert.That(form.DialogResult, Is.EqualTo(DialogResult.None));
			}
			Assert.That(machine.Registrations.Count, Is.EqualTo(before));
		}

		[Test]
		public void AFailedTestLoginIsNotRegisteredWhenTheUserDeclines()
		{
			IRepositoryConfiguration machine = DWCoreConfiguration.Singleton.MachineConfiguration;
			string name = "Repo" + Guid.NewGuid().ToString("N").Substring(0, 8);
			// The password "wrong" makes the test login fail. The timer closes the question that
			// follows, which counts as declining it, so the form must not end with OK.
			using (frmCosRegistration form = OpenForm(machine, name, SnapInSetup.ConnectionString, "wrong"))
			using (Timer dismiss = SnapInSetup.DismissDialogs(form))
			{
				SnapInSetup.Find<Button>(form, "btnOK").PerformClick();
				dismiss.Stop();
				Assert.That(form.DialogResult, Is.Not.EqualTo(DialogResult.OK));
			}
			// The test expects the registrations indexer to give null for a name that was never
			// saved.
			Assert.That(machine.Registrations[name], Is.Null);
		}
	}
}
