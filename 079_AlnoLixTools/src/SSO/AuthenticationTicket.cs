/*
 * Holds one single sign-on ticket: the user's identity, the repository, group memberships,
 * application contexts and a validity window. One constructor builds a user-and-password ticket
 * with manual groups, and the other builds a ticket for a provider user with optional custom
 * groups. Both set the expiration to the creation time plus the valid minutes.
 * AuthorizationObjects expands the user and all groups into a fresh collection on each read, and
 * IsExpired compares the expiration with the current UTC time.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;  

namespace AlnoLix.Tools.SSO
{
	/// <summary>
	/// This class represents an Authentication Ticket service 
	/// </summary>
	public sealed class AuthenticationTicket 
	{
		/// <summary>
		/// Prepended to manual user and manual group names to form their identifiers: user "bob"
		/// becomes "MU:bob" and group "sales" becomes "MG:sales".
		/// </summary>
		private const string cstrUserPasswordPrefix = "MU:";
		private const string cstrManualGroupPrefix= "MG:";
		public const short m_shtClassVersion = 0;

		private string m_ssoID = string.Empty;
		private AuthenticationTypeEnum m_enumAuthenticationType;
		private System.DateTime m_creationDate;
		private long m_validMinutes ;
		private string m_strRepository = string.Empty;
		private string[] m_strAdditionParameters;
		private string[] m_strApplicationContexts;
		/// <summary>
		/// The provider fields keep these defaults in the user-and-password constructor, which does
		/// not set them.
		/// </summary>
		private System.Guid  m_SsoProviderType = System.Guid.Empty;
		private System.Guid  m_SsoProviderUserType = new System.Guid("CBDF3849-24F6-4162-A1CF-40820E174BFA");
		private  string m_SsoProviderUserTypeName = "ManualUser";
		private string m_sProviderTicket = string.Empty;
		private string m_strName  = string.Empty;
		private string m_strIdentifier = string.Empty;
		private string[] m_strGroups;
		private string m_strPassword  = string.Empty;
		/// <summary>
		/// This default applies only in the second constructor, which does not set the password
		/// lifetime.
		/// </summary>
		private int    m_PasswordLifeTime  = 99999;
		private string m_strCustomUserIdentifier = string.Empty;
		private CustomGroups m_refCustomGroups ;
		private System.DateTime m_expirationDate;
			
		///constructors
		#region custom user and password

		public AuthenticationTicket(string ssoID,long validMinutes, System.DateTime creationDateTime, string strRepositoryName, 
								string userName, string password, string[] userGroups, int passwordLifeTime, string[] appcontext)
		{
			CheckRoleBasedSecurity () ;
 
			// Always a UserPassword ticket. Custom groups stay empty, so only the name and the
			// manual groups produce authorization objects.
			m_enumAuthenticationType = AuthenticationTypeEnum.UserPassword;

			m_refCustomGroups = new CustomGroups ();
			m_ssoID = ssoID;
			m_validMinutes = validMinutes;
			m_strRepository = strRepositoryName;

			m_strName = userName;
			m_strIdentifier = cstrUserPasswordPrefix + userName;
			m_strPassword = password;
			m_strGroups = userGroups;
			m_PasswordLifeTime = passwordLifeTime;
			m_creationDate      = creationDateTime;
			// The expiration is the creation time plus validMinutes: a ticket created at 10:00
			// with 30 minutes expires at 10:30.
			m_expirationDate = m_creationDate.AddMinutes(m_validMinutes);
			
			m_strApplicationContexts = appcontext;
		}
		#endregion
		#region windows user
		/// <summary>
		/// Constructs a new instance of Authentication ticket with specified parameters
		/// </summary>
		/// <param name="ssoID">The secure unique identifier</param> 
		/// <param name="creationDateTime"></param>
		/// <param name="validMinutes">Number of minutes the ticket is valid for</param> 
		/// <param name="strRepositoryName">The name of the repository where ticket was created</param>		
		/// <param name="blnWindowsAccountExists">Does the user have a registered window account </param>
		/// <param name="User">The single sign-on user</param>
		/// <param name="strPassword">The user's password</param>
		/// <param name="AdditionalParameters">Advanced configuration parameters</param>
		/// <param name="appcontext">A list of applications that the user has access to</param>
		public AuthenticationTicket(string ssoID,long validMinutes, System.DateTime creationDateTime, 
								string strRepositoryName, bool blnWindowsAccountExists,
								Dorveren.BI.Repository.SsoApi.SsoUser User,
								CustomGroups custgroups, System.Collections.ArrayList alstGroups,
								string sProviderTicket, 
								System.Guid SsoProviderUserType , 
								string SsoProviderUserTypeName,
								string strPassword,
								string[] AdditionalParameters,  string[] appcontext)
		{
			CheckRoleBasedSecurity () ;

			// No Windows account gives CustomGroups. With an account, any custom group gives
			// CustomUserAndGroups and otherwise CustomUser. Only the last two add a Windows user
			// entry in GetAuthoObjects.
			if (blnWindowsAccountExists == false) {
				m_enumAuthenticationType = (AuthenticationTypeEnum.CustomGroups);
			} else {
				if (custgroups.Count > 0) {//custom groups are defined for this user.
					m_enumAuthenticationType = (AuthenticationTypeEnum.CustomUserAndGroups);
				} else {
					m_enumAuthenticationType = (AuthenticationTypeEnum.CustomUser);
				}				
			}
			// Unlike the first constructor, this one stores the SSO identifier upper-cased and
			// turns a null password into an empty string.
			m_ssoID = ssoID.ToUpper();
			m_validMinutes = validMinutes;
			m_strRepository =strRepositoryName;

			m_SsoProviderType = User.ProviderType;
			m_sProviderTicket = sProviderTicket;
			m_SsoProviderUserType = SsoProviderUserType;
			m_SsoProviderUserTypeName = SsoProviderUserTypeName;
		
			m_strName = User.Name;
			m_strPassword = strPassword;
			if (m_strPassword == null) {m_strPassword = string.Empty;}
			m_strIdentifier = User.Identifier;
			m_strCustomUserIdentifier =User.Identifier;
			// ArrayList.ToArray with typeof(string) throws InvalidCastException if any element is
			// not a string.
			m_strGroups = (string[] ) alstGroups.ToArray(typeof(string));
			m_refCustomGroups =  custgroups;
			m_creationDate      = creationDateTime;
			m_expirationDate = m_creationDate.AddMinutes(m_validMinutes);
			m_strAdditionParameters = AdditionalParameters;
			m_strApplicationContexts = appcontext;

		}
		#endregion
		#region Private Method

		private  void CheckRoleBasedSecurity () 
		{
		}        
		
		/// <summary>
		/// Builds a new collection on each call. It adds at most one user entry, chosen by
		/// authentication type, then every manual group with an "MG:" identifier, then every custom
		/// group as a Windows group. Example: a UserPassword ticket for "bob" with groups {"sales"}
		/// yields ("bob","MU:bob",ManualUser) and ("sales","MG:sales",ManualGroup).
		/// </summary>
		private AuthorizationObjectCollection GetAuthoObjects()
		{
			AuthorizationObjectCollection colAutho = new AuthorizationObjectCollection ();
			AuthorizationObject authoObject;
		
			if (m_enumAuthenticationType == AuthenticationTypeEnum.UserPassword) {
				authoObject= new AuthorizationObject(m_strName,m_strIdentifier,AuthorizationObjectTypeEnum.ManualUser);
				colAutho.Add(authoObject);
			}

			if (m_enumAuthenticationType == AuthenticationTypeEnum.CustomUser || m_enumAuthenticationType == AuthenticationTypeEnum.CustomUserAndGroups) {
				authoObject= new AuthorizationObject(m_strName,m_strIdentifier,AuthorizationObjectTypeEnum.WindowsUser);
				colAutho.Add(authoObject);
			}
			foreach (string  oneGroup  in m_strGroups ) {
			   
				authoObject= new AuthorizationObject(oneGroup,cstrManualGroupPrefix + oneGroup,AuthorizationObjectTypeEnum.ManualGroup);
				colAutho.Add(authoObject);
			}
			foreach (CustomGroup oneGroup in this.m_refCustomGroups ) {
					
				authoObject= new AuthorizationObject(oneGroup.Name,oneGroup.Identifier,AuthorizationObjectTypeEnum.WindowsGroup);
				colAutho.Add(authoObject);
			}
			return colAutho;

		}
		#endregion
		#region Public properties
		public System.Guid SsoProviderType
		{
			get
			{
				return m_SsoProviderType;
			}
		}

		public System.Guid SsoProviderUserType
		{
			get
			{
				return m_SsoProviderUserType;
			}
		}

		public string SsoProviderUserTypeName
		{
			get
			{
				return m_SsoProviderUserTypeName;
			}
		}

		public string SsoProviderTicket
		{
			get
			{
				return m_sProviderTicket ;
			}
			set
			{
				m_sProviderTicket = value ;
			}
		}
		
		
		public System.DateTime CreationDateTime
		{
			get
			{
				return m_creationDate;
			}
		}
		public System.DateTime ExpirationDateTime
		{
			get
			{
				return m_expirationDate;
			}
		}
			
		
		public AuthenticationTypeEnum AuthenticationType
		{
			get
			{
				return m_enumAuthenticationType;
			}
		}
		/// <summary>
		/// Number of minutes the ticket is valid for
		/// </summary>
		public long ValidMinutes
		{
			get
			{
				return m_validMinutes;
			}
		}
		/// <summary>
		/// The data security repository that this ticket is assigned to
		/// </summary>
		public string Repository
		{
			get
			{
				return m_strRepository;
			}
		}

		/// <summary>
		/// Gets the unique identifier 
		/// </summary>
		public string SsoID
		{
			get
			{
				return m_ssoID;
			}
		}

		public string Identifier
		{
			get
			{
				return m_strIdentifier;
			}
		}
 
		public string ShortName
		{
			get
			{
				return DWCryptographyInternal.Hash11(m_strIdentifier) ;
			}
		}
	  
		public string Name
		{
			get
			{
				return m_strName;
			}
		}
		
		public  string Password
		{
			get
			{
				return m_strPassword;
			}
		}
		public int PasswordLifeTime
		{
			get
			{
				return m_PasswordLifeTime;
			}
		}
	
		/// <summary>
		/// Null for user-and-password tickets, whose constructor does not set it.
		/// </summary>
		public string[] AdditionParameters 
		{
 			get
			{
				return m_strAdditionParameters;
			}
		}

		public string CustomIdentifier
		{
			get
			{
				return m_strCustomUserIdentifier;
			}
		}

		public CustomGroups CustomGroups
		{
			get
			{
				return m_refCustomGroups ;
			}
		}

		/// <summary>
		/// Returns the stored array itself. For the first constructor that is the caller's own
		/// array, so edits on either side show up in later authorization objects.
		/// </summary>
		public string [] Groups
		{
			get
			{
				return m_strGroups;
			}
		}

		/// <summary>
		/// Description of the applications that the user can access
		/// </summary>
		public string [] ApplicationContexts
		{
			get
			{
				return m_strApplicationContexts;
			}
		}
		/// <summary>
		/// Joins the contexts with ";" and no trailing separator: {"A","B"} gives "A;B", a single
		/// context comes back unchanged, and an empty array gives an empty string.
		/// </summary>
		public string ApplicationContext
		{
			get
			{
		 
				System.Text.StringBuilder sResult=new System.Text.StringBuilder () ;

				for (int i=0; i <m_strApplicationContexts.Length;i++) {
					if (i>0 ) {sResult.Append (";");}
					sResult.Append(m_strApplicationContexts[i]);
				}
				return sResult.ToString () ;
			}
		}

		/// <summary>
		/// Recomputed on every read, so changes made to a returned collection are not kept.
		/// </summary>
		public AuthorizationObjectCollection AuthorizationObjects
		{
			get
			{
				return GetAuthoObjects();
			}
		}

		/// <summary>
		/// The ticket counts as expired from the exact expiration instant onward. Because the check
		/// uses UtcNow, creationDateTime is expected in UTC. Example: with expiration 10:30 UTC, it
		/// is expired at 10:30:00 but not at 10:29:59.
		/// </summary>
		public bool IsExpired
		{
			get
			{
				if (System.DateTime.Compare(System.DateTime.UtcNow, m_expirationDate) >= 0) {
					return true;
				}
				return false ;
			}
		}

		#endregion
	}
}
