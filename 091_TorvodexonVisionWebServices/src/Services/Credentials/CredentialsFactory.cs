using System;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Handlers;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Services.Credentials;
using Dorveren.BI.Repository.Sso;

namespace Torvodex.onVision.WebServices.Services.Credentials
{
	/// <summary>Makes the sign-on credentials of a session or a metadata request.</summary>
	public interface ICredentialsFactory
	{
		ICredentials CreateCredentials(Guid providerGuid, string userName, string password);
		ICredentials CreateCredentials(RequestDefinitionBase requestDefinition);
		void GetProviderInfo(ICredentials credentials, out Guid providerGuid, out SsoDefinition.Provider provider);
	}

	/// <summary>User name and password for a sign-on provider (the repository's own users: Guid.Empty).</summary>
	public class UserCredentials : ICredentials
	{
		public UserCredentials(Guid providerGuid, string userName, string password)
		{
			ProviderGuid = providerGuid;
			UserName = userName;
			Password = password;
		}

		public Guid ProviderGuid { get; private set; }
		public string UserName { get; private set; }
		public string Password { get; private set; }
	}

	public class CredentialsFactory : ICredentialsFactory
	{
		public ICredentials CreateCredentials(Guid providerGuid, string userName, string password)
		{
			return new UserCredentials(providerGuid, userName, password);
		}

		/// <summary>The credentials a request names; a provider that is no GUID counts as the repository's own users.</summary>
		public ICredentials CreateCredentials(RequestDefinitionBase requestDefinition)
		{
			Guid providerGuid;
			if (!Guid.TryParse(requestDefinition.Provider, out providerGuid))
				providerGuid = Guid.Empty;
			return new UserCredentials(providerGuid, requestDefinition.UserName, requestDefinition.Password);
		}

		/// <summary>The provider the credentials sign on with: manual (the repository's users) or custom.</summary>
		public void GetProviderInfo(ICredentials credentials, out Guid providerGuid, out SsoDefinition.Provider provider)
		{
			providerGuid = credentials.ProviderGuid;
			provider = SsoDefinition.GetProvider(providerGuid);
		}
	}
}
