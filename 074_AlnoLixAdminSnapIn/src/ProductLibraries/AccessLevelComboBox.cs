// Missing from the tree: AlnoLix.Tools.Configuration.AccessLevelComboBox (079 lacks it), the
// choice of the configuration (user, machine, …) a repository registration is saved in. It
// belongs in 079; it stands here until 079 has it.
using System.Collections.Generic;
using System.Windows.Forms;
using Torvodex.Common.Tools;

namespace AlnoLix.Tools.Configuration
{
	public class AccessLevelComboBox : ComboBox
	{
		public AccessLevelComboBox(IRepositoryConfiguration selectedConfiguration)
		{
			DropDownStyle = ComboBoxStyle.DropDownList;
			Dock = DockStyle.Fill;
			foreach (IRepositoryConfiguration configuration in DWCoreConfiguration.Singleton.Configurations)
				Add(configuration);
			SelectedConfiguration = selectedConfiguration;
		}

		private NodeItem<IRepositoryConfiguration> Add(IRepositoryConfiguration configuration)
		{
			NodeItem<IRepositoryConfiguration> item = new NodeItem<IRepositoryConfiguration>(configuration, c => c.Type.Caption());
			Items.Add(item);
			return item;
		}

		/// <summary>The configuration chosen; one not offered yet is added when set.</summary>
		public IRepositoryConfiguration SelectedConfiguration
		{
			get
			{
				NodeItem<IRepositoryConfiguration> item = SelectedItem as NodeItem<IRepositoryConfiguration>;
				return item == null ? null : item.Value;
			}
			set
			{
				if (value == null) return;
				foreach (NodeItem<IRepositoryConfiguration> item in Items)
					if (ReferenceEquals(item.Value, value))
					{
						SelectedItem = item;
						return;
					}
				SelectedItem = Add(value);
			}
		}
	}
}
