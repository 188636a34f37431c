/*
 * Enterprise-scope file configuration that reports renames to its registry manager and also hides
 * registrations that belong to another tenant.
 */
using System;

using Torvodex.Common.Tools;
using Torvodex.Common.Tools.Xml;
using AlnoLix.LogAPI.Core.LogClientServiceClient;

namespace AlnoLix.Tools.Configuration
{
	internal class EnterpriseConfiguration : FileConfiguration
	{
		private EnterpriseRegistryManager _manager;

		public EnterpriseConfiguration(DWCoreConfiguration parent, EnterpriseRegistryManager manager, string name, string source)
			: base (parent, ConfigurationScope.Enterprise, name, source)
		{
			_manager = manager;
		}

		public override string Name
		{
			set
			{
				string prevName = base.Name;
				base.Name = value;

				// The base constructor assigns Name before _manager is set, so construction sends
				// no notification. A later rename that changes only case is ignored as well.
				if (_manager != null && String.Compare(prevName, value, true) != 0)
				{
					_manager.OnConfigurationNameChange(prevName, this);
					_manager.UpdateConfiguration(this, prevName);
				}
			}
		}

		protected override Configuration CreateInstance(string name, string source)
		{
			return new EnterpriseConfiguration(Parent, _manager, name, source);
		}

		protected override bool FilterInternal(RepositoryRegistration registration, bool isAdmin)
		{
			if (base.FilterInternal(registration, isAdmin))
			{
				return true;
			}

			// A registration is removed only when both the current tenant and its own tenant are
			// non-empty and differ ignoring case. Tenants "a" and "A" keep it, and an empty tenant
			// on either side keeps it.
			string tenant = TenantInspector.GetTenant();

			return !String.IsNullOrEmpty(tenant) &&
					!String.IsNullOrEmpty(registration.Tenant) &&
					String.Compare(registration.Tenant, tenant, true) != 0;
		}
	}
}
