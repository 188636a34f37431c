using System.Globalization;

namespace Dorveren.Reporting.DataProvider
{
	//
	// Connection parameters for single connection
	//
	public sealed class ConnectionParameters
	{
		// data members
		private string server; // MP server
		/// <summary>
		/// Ports are passed through unvalidated; 0 reaches the bridge as is.
		/// </summary>
		private int port; // MP port
		private string tenant; // MP tenant
		private string user; // MP user
		private string password; // MP password
		private string ticket; // MP ticket
		private string casServer; // CAS server
		private int casPort; // CAS port
		private string ldapServer; // LDAP server
		private int ldapPort; // LDAP port
		/// <summary>
		/// May be null; it is handed to the bridge unchanged.
		/// </summary>
		private CultureInfo language; // UI language

		//
		// Construct all parameters
		public ConnectionParameters(string _server, int _port)
		{
			// set values
			server = _server;
			port = _port;
		}

		// retrieves or sets the MP server
		public string Server { get { return server; } set { server = value; } }
		// retrieves or sets the MP port
		public int Port { get { return port; } set { port = value; } }
		// retrieves or sets the MP tenant
		public string Tenant { get { return tenant; } set { tenant = value; } }
		// retrieves or sets the MP login
		public string Username { get { return user; } set { user = value; } }
		// retrieves or sets the MP password
		public string Password { get { return password; } set { password = value; } }
		// retrieves or sets the MP ticket
		public string Ticket { get { return ticket; } set { ticket = value; } }
		// retrieves or sets the CAS server
		public string CASServer { get { return casServer; } set { casServer = value; } }
		// retrieves or sets the CAS port
		public int CASPort { get { return casPort; } set { casPort = value; } }
		// retrieves or sets the LDAP server
		public string LDAPServer { get { return ldapServer; } set { ldapServer = value; } }
		// retrieves or sets the LDAP port
		public int LDAPPort { get { return ldapPort; } set { ldapPort = value; } }
		// retrieves or sets the Language
		public CultureInfo Locale { get { return language; } set { language = value; } }

		// retrieve native bridge parameters
		internal Bridge.ConnectionParameters GetBridgeParameters()
		{
			// Copies every field into a fresh bridge object, so changes made here afterwards do
			// not reach an existing connection.
			Bridge.ConnectionParameters bp = new Bridge.ConnectionParameters();
			// set values
			bp.Server = server;
			bp.Port = port;
			bp.Tenant = tenant;
			bp.Username = user;
			// The password and ticket are copied as plain strings into the bridge parameters.
			bp.Password = password;
			bp.Ticket = ticket;
			bp.CasServer = casServer;
			bp.CasPort = casPort;
			bp.LdapServer = ldapServer;
			bp.LdapPort = ldapPort;
			bp.Language = language;
			// return result
			return bp;
		}
	}
}
