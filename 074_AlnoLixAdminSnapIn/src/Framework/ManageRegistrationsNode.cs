// Missing from the tree: the snap-in's scope nodes that the registration list reaches through
// ManageRegistrationsNode (the console shows them in its scope pane; see stubs/ for the console).
using System.Windows.Forms;
using AlnoLix.Tools.Configuration;

namespace AlnoLix.Admin.SnapIn
{
	/// <summary>The "manage registrations" node; its result view is ManageRepositoryRegistrations.</summary>
	public class ManageRegistrationsNode
	{
		public ManageRegistrationsNode(RootNode rootNode)
		{
			RootNode = rootNode;
		}

		public RootNode RootNode { get; private set; }
	}

	/// <summary>The snap-in's root node.</summary>
	public class RootNode
	{
		public RootNode()
		{
			CommonObjectStoresNode = new CommonObjectStoresNode();
		}

		public CommonObjectStoresNode CommonObjectStoresNode { get; private set; }

		/// <summary>Reads one configuration's registrations again from its store.</summary>
		public void RefreshOneRepositoryConfiguration(IRepositoryConfiguration configuration)
		{
			configuration.Refresh();
			CommonObjectStoresNode.ReloadCommonObjectStores();
		}
	}

	/// <summary>The node that lists the repositories (common object stores) of all configurations.</summary>
	public class CommonObjectStoresNode
	{
		/// <summary>Reloading happens from the console's node; the registrations are read from the configurations.</summary>
		public void ReloadCommonObjectStores()
		{
			DWCoreConfiguration.Singleton.Refresh();
		}

		/// <summary>
		/// Opens the registration form for a new registration; with selectConfiguration false the
		/// registration goes into the given configuration. Returns the saved registration, or null.
		/// </summary>
		public IRepositoryRegistration CreateCommonObjectStoreRegistration(IRepositoryConfiguration configuration, bool selectConfiguration)
		{
			using (frmCosRegistration form = new frmCosRegistration(FormMode.Create, selectConfiguration ? null : configuration))
			{
				if (form.ShowDialog() != DialogResult.OK || form.RepositoryConnection == null)
					return null;
				ReloadCommonObjectStores();
				return form.RepositoryConnection.CommonObjectStore;
			}
		}
	}
}
