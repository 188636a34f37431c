using System;
using System.Collections;

namespace Dorveren.BI.Repository.Sso
{
	/// <summary>What an SSO provider reports of itself: its type and the types of its users and groups.</summary>
	public interface ISsoProviderInformation
	{
		Guid ProviderType { get; }
		Guid ProviderUserType { get; }
		Guid ProviderGroupType { get; }
		string Name { get; }
	}

	/// <summary>The SSO providers of a repository.</summary>
	public interface ISsoProviderInformations : IEnumerable
	{
		int Count { get; }
		ISsoProviderInformation this[int index] { get; }
	}
}
