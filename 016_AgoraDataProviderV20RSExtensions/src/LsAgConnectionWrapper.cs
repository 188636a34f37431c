using System;
using Microsoft.ReportingServices.DataProcessing;
using Microsoft.ReportingServices.DataExtensions;
using Agora.DataProvider.V20;

namespace Agora.DataProvider.V20.RSExtensions
{
	// LsAgConnectionWrapper wraps the connection object and is returned by the developer query
	// designer programmatically from the Connection property.
	// All methods and properties call through to the wrapped connection.
	internal class LsAgConnectionWrapper : ConnectionExtension, IDbConnectionWrapper
	{
		public LsAgConnectionWrapper()
			: base(new LsAgConnection20())
		{
		}

		#region IDbConnection Members
		
		//A wrapper must override ConnectionString and store
		// it inside the wrapper derived class in its own store
		// so that the user is holding onto it in case we need
		// at to recreate the connection later
		public override string ConnectionString
		{
			get 
			{
				// Credentials are merged in only when a user name is set; otherwise the stored
				// string is returned untouched.
				if (m_userName != null && m_userName != "")
				{
					// Reading the property rewrites the stored string, stripping any old username
					// and password before appending the current ones.
					m_connectionString = AppendCredentials();
				}
				return   m_connectionString;
			}
			set{m_connectionString=value;}
		}

		public override IDbCommand CreateCommand()
		{
			return new LsAgCommandWrapperExtension(this.UnderlyingConnection.CreateCommand());
		}

		public override void Close()
		{
			base.Close();
			return;
		}

		public override int ConnectionTimeout
		{
			get 
			{
				return base.ConnectionTimeout;
			}
		}

		public override void Open()
		{
			base.Open();
		}


		//A wrapper must override LocalizedName and may want to store
		// it inside the wrapper derived class in its own store
		// so that the user is holding onto it in case we need
		// at to recreate the connection later
		public override string  LocalizedName
		{
			get
			{
				return  base.LocalizedName;
			}
		}
		#endregion

		#region IDbConnectionWrapper Members

		System.Data.IDbConnection IDbConnectionWrapper.Connection 
		{
			get
			{
				string conString;
				// The overridden getter gives the new connection the credential-merged string.
				conString = this.ConnectionString;
				// A fresh connection is returned on every read; the caller owns and must dispose
				// it.
				return  new LsAgConnection20(conString);
			}
		}

		#endregion

		#region Private Member Variables
		protected override string AppendCredentials()
		{
			// With SQL authentication, existing username= and password= pairs are removed
			// case-insensitively and the current ones appended, so repeated calls never stack
			// duplicate credentials.
			if(m_integratedSecurity == false)
			{
				// A null or empty string is returned as is, without credentials.
				if(m_connectionString != null && m_connectionString != "")
				{
					//need to find out if there is username, password in the string already
					string[] conSplitArray = m_connectionString.Split(';');
					// The field is rebuilt in place from the kept pairs; for example
					// "Server=a;UserName=x;password=y" becomes "Server=a".
					m_connectionString = "";
					for(int index = 0; index < conSplitArray.Length; index++)
					{
						if(!conSplitArray[index].ToLower().StartsWith("username=") && !conSplitArray[index].ToLower().StartsWith("password="))
						{
							if(m_connectionString != "")
							{
								m_connectionString += ";" + conSplitArray[index];
							}
							else
							{
								m_connectionString = conSplitArray[index];
							}
						}
					}
					// The appended credentials are returned but not stored, so the field holds
					// only the stripped string.
					return m_connectionString + ";username=" + m_userName + ";password=" + m_password;
				}
				return m_connectionString;
			}
			else
			{
				//need to find out if there is the integrated security already
				if(m_connectionString != null)
				{
					// Integrated security also strips any username and password pairs before
					// adding Integrated Security=SSPI; a null string yields an empty string.
					string[] conSplitArray = m_connectionString.Split(';');
					m_connectionString = "";
					for(int index = 0; index < conSplitArray.Length; index++)
					{
						if(!conSplitArray[index].ToLower().StartsWith("username=") && !conSplitArray[index].ToLower().StartsWith("password="))
						{
							if(m_connectionString != "")
							{
								m_connectionString += ";" + conSplitArray[index];
							}
							else
							{
								m_connectionString = conSplitArray[index];
							}
						}
					}
					return m_connectionString + ";Integrated Security=SSPI";
				}
				return "";
			}
		}
		#endregion


		#region IDbConnectionExtension Members

		public override string Impersonate
		{
			set
			{
				base.Impersonate = value;
			}
		}

		#endregion

		public override IDbTransaction BeginTransaction()
		{
			return base.BeginTransaction ();
		}

		public override void SetConfiguration(string configInfo)
		{
			base.SetConfiguration (configInfo);
		}
	}
}
