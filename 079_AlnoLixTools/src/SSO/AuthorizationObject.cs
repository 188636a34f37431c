/*
 * Pairs a display name with an identifier and an authorization type, all fixed at construction.
 * AuthenticationTicket creates one for each user or group entry it expands.
 */
namespace AlnoLix.Tools.SSO
{
	/// <summary>
	/// This class represents an authorized object 
	/// </summary>
	public class AuthorizationObject
	{
		private string m_strName;
		private string m_strIdentifier;
		private AuthorizationObjectTypeEnum m_enumAuthorizationType;

		public AuthorizationObject(string name, string identifier, AuthorizationObjectTypeEnum type)
		{
			m_strName = name;
			m_strIdentifier = identifier;
			m_enumAuthorizationType = type;
		}
		public string Name
		{
			get
			{
				return m_strName;
			}
		}
		public string Identifier
		{
			get
			{
				return m_strIdentifier;
			}
		}
		public AuthorizationObjectTypeEnum AuthorizationObjectType
		{
			get
			{
				return m_enumAuthorizationType;
			}
		}
	}
}
