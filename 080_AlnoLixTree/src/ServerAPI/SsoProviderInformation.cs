using System;
using System.Collections;
using System.Collections.Generic;

namespace Dorveren.BI.Repository.Sso
{
	/// <summary>What an SSO provider reports of itself: its type and the types of its users and groups.</summary>
	public interface ISsoProviderInformation
	{
		Guid ProviderType { get; }
		Guid ProviderUserType { get; }
		Guid ProviderGroupType { get; }
		string Name { get; }
		/// <summary>Whether the sign-on through this provider asks for a user name.</summary>
		bool NeedsUserName { get; }
		/// <summary>Whether the sign-on through this provider asks for a password.</summary>
		bool NeedsUserPassword { get; }
	}

	/// <summary>The SSO providers of a repository.</summary>
	public interface ISsoProviderInformations : IEnumerable
	{
		int Count { get; }
		ISsoProviderInformation this[int index] { get; }
	}

	/// <summary>
	/// A provider registered in the SSO store of a repository (table SsoProvider). Its user and
	/// group types are reported by the provider assembly in the sign-in service, which is not part
	/// of this tree: they stay empty.
	/// </summary>
	internal sealed class RepositorySsoProvider : ISsoProviderInformation
	{
		private readonly Guid m_ProviderType;
		private readonly string m_Name;
		private readonly bool m_NeedsCredentials;

		internal RepositorySsoProvider(Guid providerType, string name, bool needsCredentials)
		{
			m_ProviderType = providerType;
			m_Name = name;
			m_NeedsCredentials = needsCredentials;
		}

		public Guid ProviderType { get { return m_ProviderType; } }
		public Guid ProviderUserType { get { return Guid.Empty; } }
		public Guid ProviderGroupType { get { return Guid.Empty; } }
		public string Name { get { return m_Name; } }
		public bool NeedsUserName { get { return m_NeedsCredentials; } }
		public bool NeedsUserPassword { get { return m_NeedsCredentials; } }
	}

	/// <summary>The providers registered in the SSO store of a repository.</summary>
	internal sealed class RepositorySsoProviders : ISsoProviderInformations
	{
		private readonly List<ISsoProviderInformation> m_List = new List<ISsoProviderInformation>();

		internal void Add(ISsoProviderInformation provider)
		{
			m_List.Add(provider);
		}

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
