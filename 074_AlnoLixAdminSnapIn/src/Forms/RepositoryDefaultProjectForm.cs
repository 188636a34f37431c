// Missing from the tree: the snap-in's dialog that marks a registration as the default repository
// and sets its default project and report catalog (opened from the registration list's Default
// column). It offers "all" (the empty ID) and the project and report catalog already set.
using System;
using System.Windows.Forms;
using AlnoLix.Tools.Configuration;

namespace AlnoLix.Admin.SnapIn.Forms
{
	public class RepositoryDefaultProjectForm : Form
	{
		private readonly CheckBox chkDefault = new CheckBox { Text = "Default repository", Dock = DockStyle.Top };
		private readonly ComboBox cboProject = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Dock = DockStyle.Top };
		private readonly ComboBox cboCatalog = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Dock = DockStyle.Top };

		private sealed class Entry
		{
			public Guid ID;
			public string Name;
			/// <summary>
			/// The combo boxes show this text for each entry.
			/// </summary>
			public override string ToString() { return Name; }
		}

		public RepositoryDefaultProjectForm(IRepositoryRegistration registration)
		{
			Text = registration.Name;
			chkDefault.Checked = registration.IsDefault;
			Fill(cboProject, registration.DefaultProject, registration.DefaultProjectName, AlnoLix.Resource.Strings_Snapin_Forms.Label_AllProjects);
			Fill(cboCatalog, registration.DefaultReportCatalog, registration.DefaultReportCatalogName, AlnoLix.Resource.Strings_Snapin_Forms.Label_AllCatalogs);
			Button btnOK = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
			Button btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Dock = DockStyle.Bottom };
			// Docking works from the last control added back to the first. The two buttons
			// therefore settle at the bottom with Cancel lowest, and the top-docked controls read
			// checkbox, project, catalog from the top down.
			Controls.Add(cboCatalog);
			Controls.Add(cboProject);
			Controls.Add(chkDefault);
			Controls.Add(btnOK);
			Controls.Add(btnCancel);
			AcceptButton = btnOK;
			CancelButton = btnCancel;
		}

		private static void Fill(ComboBox combo, Guid id, string name, string allText)
		{
			// The "all" entry comes first and carries the empty ID.
			combo.Items.Add(new Entry { ID = Guid.Empty, Name = allText });
			// A project or catalog that is already set is added as a second entry, under the name
			// the registration stores.
			if (id != Guid.Empty)
				combo.Items.Add(new Entry { ID = id, Name = name });
			// Selecting the last entry picks the one already set, or "all" when the ID is empty;
			// with no ID there is one entry, so index 0 is chosen.
			combo.SelectedIndex = combo.Items.Count - 1;
		}

		public bool UseAsDefault { get { return chkDefault.Checked; } }
		/// <summary>
		/// Fill always leaves an entry selected, and the drop-down list style offers no blank
		/// choice, so the cast has an Entry to work on.
		/// </summary>
		public Guid SelectedProject { get { return ((Entry)cboProject.SelectedItem).ID; } }
		public string SelectedProjectName { get { return ((Entry)cboProject.SelectedItem).Name; } }
		public Guid SelectedCatalog { get { return ((Entry)cboCatalog.SelectedItem).ID; } }
		public string SelectedCatalogName { get { return ((Entry)cboCatalog.SelectedItem).Name; } }
	}
}
