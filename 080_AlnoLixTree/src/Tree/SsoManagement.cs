using System;
using System.Collections;
using System.Collections.Generic;
using Dorveren.BI.Repository.Sso;

namespace AlnoLix.Tree
{
	/// <summary>
	/// The user management of a repository: its SSO providers.
	/// </summary>
	public class SsoManagement
	{
		private readonly Root m_Root;

		internal SsoManagement(Root root)
		{
			m_Root = root;
		}

		public Root Root()
		{
			return m_Root;
		}

		/// <summary>
		/// The SSO providers that report their user and group types. Those are reported by the
		/// provider assemblies running in the SSO service, which is not part of this tree (a
		/// sign-in service is not rebuilt): here no provider reports, and only the basic user and
		/// group types of the repository apply.
		/// </summary>
		public ISsoProviderInformations Providers
		{
			get { return new SsoProviderInformations(); }
		}

		/// <summary>The settings of the SSO store (table SsoSetting); null when it holds none.</summary>
		public SsoSetting SsoSetting
		{
			get
			{
				SsoSettings settings = new SsoSettings(null, true);
				settings.SetRoot(m_Root);
				settings.Init(string.Empty);
				foreach (SsoSetting setting in settings)
					return setting;
				return null;
			}
		}

		/// <summary>
		/// Whether the session's user may change his password: he holds the SSO permission
		/// 'Edit password' through an SSO role given to him or to one of his manual groups.
		/// </summary>
		public bool HasEditPasswordRight()
		{
			if (!m_Root.Connected)
				return false;
			return m_Root.Data.HasSsoPermission(AlnoLix.ServerAPI.Database.SsoPermissionType.EditPassword);
		}

		private sealed class SsoProviderInformations : ISsoProviderInformations
		{
			private readonly List<ISsoProviderInformation> m_List = new List<ISsoProviderInformation>();

			public int Count
			{
				get { return m_List.Count; }
			}

			public ISsoProviderInformation this[int index]
			{
				get { return m_List[index]; }
			}

			public IEnumerator GetEnumerator()
			{
				return m_List.GetEnumerator();
			}
		}
	}
}
