// Missing from the tree: the snap-in's dialog that chooses the applications a repository
// registration is offered to (opened from the registration list's Applications column).
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Torvodex.Common.Tools;

namespace AlnoLix.Admin.SnapIn.Forms
{
	public class ApplicationsListForm : Form
	{
		private readonly CheckedListBox lstApplications = new CheckedListBox();

		public ApplicationsListForm(List<DorverenBiApplication> applications, string registrationName)
		{
			Text = registrationName;
			lstApplications.Dock = DockStyle.Fill;
			lstApplications.CheckOnClick = true;
			// Every known application is offered, checked when the given list has one with the
			// same Id; each item shows the application's Name.
			foreach (DorverenBiApplication app in DorverenBiApplications.Applications)
				lstApplications.Items.Add(new NodeItem<DorverenBiApplication>(app, a => a.Name), applications.Any(a => a.Id == app.Id));
			Button btnOK = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
			Button btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Dock = DockStyle.Bottom };
			// The Fill list is added before the bottom-docked buttons, so the buttons take their
			// strips first and the list fills the rest.
			Controls.Add(lstApplications);
			Controls.Add(btnOK);
			Controls.Add(btnCancel);
			AcceptButton = btnOK;
			CancelButton = btnCancel;
		}

		public IEnumerable<DorverenBiApplication> SelectedApplications
		{
			// ToList copies the checked items at the time of the call, in list order.
			get { return lstApplications.CheckedItems.Cast<NodeItem<DorverenBiApplication>>().Select(i => i.Value).ToList(); }
		}
	}
}
