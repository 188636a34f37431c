// Missing from the tree: the part of Torvodex.Common.Tools.Authentication that finds the saved
// sign-in credentials (073) of a repository registration. It reads the repository registrations of
// AlnoLix.Tools (079), which 073 does not reference, so it stands here.
using AlnoLix.Tools.Configuration;

namespace Torvodex.Common.Tools.Authentication
{
	/// <summary>Finds the saved credentials of a repository registration.</summary>
	public class AuthenticationRegistryManager
	{
		private readonly string m_ApplicationName;

		public AuthenticationRegistryManager() : this("AdminSnapIn") { }

		public AuthenticationRegistryManager(string applicationName)
		{
			m_ApplicationName = applicationName;
		}

		/// <summary>The saved credentials of the registration, or empty ones.</summary>
		public AuthenticationCredentials GetAuthenticationCredentials(IRepositoryRegistration registration)
		{
			AuthenticationCredentials credentials = new AuthenticationCredentials(m_ApplicationName, registration.UniqueName);
			if (!credentials.Load())
			{
				credentials.UserName = string.Empty;
				credentials.Password = string.Empty;
			}
			return credentials;
		}
	}
}
