/*
 * Drives two Windows Forms dialogs in NUnit tests without a user. Each test shows a dialog and
 * finds its controls by type or caption through a recursive walk of the control tree. It then sets
 * text, clicks buttons with PerformClick and checks DialogResult and the values the dialog
 * exposes. The open dialog test first writes a temporary folder and the registry values that set
 * the dialog's start location. The login test uses an in-memory alias that logs in only with one
 * password and counts its attempts.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.Win32;
using NUnit.Framework;
using Torvodex.Olap.ObjectModel;
using Torvodex.Reporting.Forms;
using Torvodex.Reporting.Forms.Resources;
using Torvodex.Reporting.ObjectModel;

namespace Torvodex.Reporting.Forms.Tests
{
    [TestFixture]
    public class DialogTests
    {
        /// <summary>
        /// Yields every descendant depth-first, each child before its own children. Nested panels
        /// therefore don't hide a control from the OfType searches below.
        /// </summary>
        private static IEnumerable<Control> AllControls(Control parent)
        {
            foreach (Control child in parent.Controls)
            {
                yield return child;
                foreach (Control grandChild in AllControls(child))
                    yield return grandChild;
            }
        }

        [Test]
        public void OpenDialogShowsTheLastDirectoryAndOpensOnlyAListedReport()
        {
            // A new GUID suffix gives each run its own folder, so files left by an earlier run
            // can't change the listing.
            string dir = Path.Combine(Path.GetTempPath(), "agora_094_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Path.Combine(dir, "Quarterly"));
            File.WriteAllText(Path.Combine(dir, "Sales.xml"), "<Report/>");
            File.WriteAllText(Path.Combine(dir, "Budget.xlsx"), "x");
            File.WriteAllText(Path.Combine(dir, "notes.foo"), "x");
            // Hidden and given a report extension, so it should drop out of the listing for being
            // hidden, not for its type.
            File.WriteAllText(Path.Combine(dir, ".hidden.xml"), "x");
            File.SetAttributes(Path.Combine(dir, ".hidden.xml"), FileAttributes.Hidden);
            try
            {
                // The dialog reopens where the user last was: My Documents, at this directory.
                using (RegistryKey key = Registry.CurrentUser.CreateSubKey(@"Software\Torvodex\OpenSaveAsDialog"))
                {
                    // These two values make the dialog open in My Documents at the temporary
                    // folder rather than in its usual location.
                    key.SetValue("SelectedLocation", (int)ExploreLocation.MyDocuments);
                    key.SetValue("SelectedFolderUID", dir);
                }
                using (OpenSaveAsDialog dialog = new OpenSaveAsDialog(null, null, ReportType.FormulaReport, false, true))
                {
                    dialog.Show();
                    // Lets the shown dialog handle its pending messages, so its controls are
                    // filled before the asserts read them.
                    Application.DoEvents();
                    Assert.AreEqual(dir, dialog.SelectedDirectory.FullName);
                    ListView list = AllControls(dialog).OfType<ListView>().Single();
                    string[] shown = list.Items.Cast<ListViewItem>().Select(i => i.Text).OrderBy(t => t).ToArray();
                    // The list is sorted here, so only its contents are tested. Sales.xml and
                    // Budget.xlsx appear without extensions, the subfolder appears, and notes.foo
                    // and the hidden file are left out.
                    Assert.AreEqual(new[] { "Budget", "Quarterly", "Sales" }, shown);
                    // The name box is the only combo box holding the report name Sales.
                    ComboBox name = AllControls(dialog).OfType<ComboBox>().Single(c => c.Items.Contains("Sales"));
                    Assert.IsFalse(name.Items.Contains("Quarterly"), "folders are no report names");

                    Button open = AllControls(dialog).OfType<Button>().Single(b => b.Text == Strings.UIOpenSave_Open);
                    name.Text = "notes";
                    open.PerformClick();
                    // Clicking Open with the name of a file of an unlisted type leaves
                    // DialogResult at None, so the dialog stays open.
                    Assert.AreEqual(DialogResult.None, dialog.DialogResult, "a file of another type is not opened");
                    // The lower-case name still opens Sales.xml, so the name is matched without
                    // regard to case and the extension is added back in FileName.
                    name.Text = "sales";
                    open.PerformClick();
                    Assert.AreEqual(DialogResult.OK, dialog.DialogResult);
                    Assert.AreEqual(Path.Combine(dir, "Sales.xml"), dialog.FileName);
                    dialog.Close();
                }
            }
            finally
            {
                // Runs even if an assert fails, and deletes the whole temporary tree, subfolder
                // included.
                Directory.Delete(dir, true);
            }
        }

        /// <summary>
        /// Test double for a database alias that acts as its own user settings. Its login succeeds
        /// only when Password equals the password given to the constructor.
        /// </summary>
        private sealed class Alias : IDatabaseAlias, IDatabaseAliasUserSettings
        {
            private readonly string requiredPassword;

            public Alias(string name, string requiredPassword)
            {
                UniqueName = name;
                this.requiredPassword = requiredPassword;
            }

            public string UniqueName { get; private set; }
            public string DisplayName { get { return UniqueName; } }
            public string Description { get { return string.Empty; } }
            public DatabaseAliasType Type { get { return DatabaseAliasType.Alea; } }
            public bool Connected { get; private set; }
            public bool ReportLanguageDependant { get { return false; } }
            public string UserName { get; set; }
            public string Password { get; set; }
            public bool Connect { get; set; }
            /// <summary>
            /// True as soon as a user name is set, whatever the password.
            /// </summary>
            public bool HasSufficientLoginInfo { get { return !string.IsNullOrEmpty(UserName); } }
            public IDatabaseAliasUserSettings CurrentUserSettings { get { return this; } }
            /// <summary>
            /// Counts the Login calls, so a test can check that one click tries exactly one login.
            /// </summary>
            public int Logins;

            public bool Login()
            {
                Logins++;
                // Connected is set again on every call, so a later correct password turns a failed
                // alias into a connected one.
                Connected = Password == requiredPassword;
                return Connected;
            }

            public bool Logout()
            {
                Connected = false;
                return true;
            }

            /// <summary>
            /// These events keep no handlers and never fire.
            /// </summary>
            public event EventHandler<DatabaseAliasLoggingInEventArgs> LoggingIn { add { } remove { } }
            public event EventHandler<EventArgs> Deleted { add { } remove { } }
            public event EventHandler<DatabaseAliasLoggedInFailedEventArgs> LoggedInFailed { add { } remove { } }
        }

        [Test]
        public void LoginDialogKeepsFailingAliasesOpenAndStoresTheDetailsThatLogIn()
        {
            Alias sales = new Alias("Sales", "secret");
            using (DBAliasUserSettingsForm form = new DBAliasUserSettingsForm(null, DBAliasUserSettingsForm.Mode.LoginFirstTime))
            {
                // The dictionary keys messages by alias name. Here it gives Sales a starting
                // status text, which the list shows in its third column.
                form.Initialize(new List<IDatabaseAlias> { sales }, new Dictionary<string, string> { { "Sales", "no password" } });
                form.Show();
                ListView list = AllControls(form).OfType<ListView>().Single();
                Assert.AreEqual("no password", list.Items[0].SubItems[2].Text);
                // The order is taken from the control tree: the first box is the user name and the
                // second the password, as the UserName check below confirms.
                TextBox[] boxes = AllControls(form).OfType<TextBox>().ToArray();
                Button ok = AllControls(form).OfType<Button>().Single(b => b.Text == Strings.Common_OK);

                boxes[0].Text = "anna";
                boxes[1].Text = "wrong";
                ok.PerformClick();
                Assert.AreEqual(1, sales.Logins);
                // One wrong password makes one login attempt and leaves the form open. The row's
                // status text then changes to the login-failed caption.
                Assert.AreEqual(DialogResult.None, form.DialogResult, "a failed login keeps the dialog open");
                Assert.AreEqual(Strings.DBAliasUserSettings_LoginFailed, list.Items[0].SubItems[2].Text);

                // Selects the failed row again, so the corrected password is applied to this alias
                // before the second click.
                list.Items[0].Selected = true;
                boxes[1].Text = "secret";
                ok.PerformClick();
                Assert.IsTrue(sales.Connected);
                Assert.AreEqual("anna", sales.UserName);
                // UserResult is the form's own result; the standard DialogResult is checked
                // separately.
                Assert.AreEqual(DBAliasUserSettingsForm.Result.OK, form.UserResult);
                Assert.AreEqual(DialogResult.OK, form.DialogResult);
            }
        }
    }
}
