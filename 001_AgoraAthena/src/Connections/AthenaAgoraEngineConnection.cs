using System;
using Agora.Gateway;
using csAgora = Agora.Gateway.csAgora;
using Agora.Engine;

namespace Agora.Athena.Connections
{
	/// <summary>
	/// One Connection With An Engine
	/// </summary>
	public class AthenaAgoraEngineConnection
	{
		#region Private Members

		private string _connectionString = "";
		private bool _connected;
		private string _connectionError = "";
		private bool _inUse;

		private string _logonError = "";
		private string _logonDevError = "";
		private bool _isLoggedOn;
		private string _loggedOnUser = "";
        private Agora.Gateway.csAgora _Engine;
        private string _fentenoError = "";
        private bool _isDynamic;

        #endregion Private Members

        /// <summary>
        /// An invalid session triggers Dispose, which logs off and leaves _connected false so the
        /// next Connect starts a new session.
        /// </summary>
        public void CheckConnection()
        {
            if (_Engine != null && !_Engine.System.SessionIsValid())
            {
                this.Dispose();
            }            
        }

        public bool IsDynamic
        {
            get { return _isDynamic; }
            set { _isDynamic = value; }
        }

        public bool InUse
        {
            get { return _inUse; }
            set { _inUse = value; }
        }

        /// <summary>
        /// Passed to the engine logon call; it is static, so one value applies to every connection.
        /// </summary>
        public static int ConnectionTimeout = 3000000;
        
        #region Public Read Only Properties
        /// <summary>
        /// Last Logon Error
        /// </summary>
        public string LogonError
		{
			get { return _logonError;}
		}
		/// <summary>
		/// Last Logon Dev Error
		/// </summary>
		public string LogonDevError
		{
			get { return _logonDevError;}
		}

		public string FentenoError {
			get {return _fentenoError;}
		}

		#endregion

		#region Properties
		/// <summary>
		/// Gets and sets Logged On User Property
		/// </summary>
		public string LoggedOnUser
		{
			get { return _loggedOnUser;}
			set 
			{
				_loggedOnUser = value;
				// A null value throws here. An empty name marks the connection as logged off
				// without calling the engine.
				if (value.Length==0)
				{
					_isLoggedOn=false;
				}
				else
				{
					_isLoggedOn=true;
				}
			}
		}

		/// <summary>
		/// Gets and sets the connected property
		/// </summary>
		public bool Connected
		{
			get {return _connected;}
			// The setter ignores its value and always clears the flag.
			set {_connected = false;}
		}

		/// <summary>
		/// Last Connection Error
		/// </summary>
		public string ConnectionError
		{
			get {return _connectionError;}
		}

		/// <summary>
		/// Gets and sets the connection string
		/// </summary>
		public string ConnectionString
		{
			get {return _connectionString;}
			internal set 
			{
				// Changing the target resets the connection state, so the next Connect opens a new
				// session.
				_connectionString = value;
				_connected = false;
				_inUse     = false;
			}
		}
		#endregion

		#region Public Methods

		/// <summary>Connects To The Configured Engine</summary>
		public Boolean Connect()
		{
			if (_connectionString.Length==0)
			{
				throw new Exception("Set Connection String Before Connecting");
			}


			// An existing session is reused; only a disconnected instance creates a new engine.
			if (!_connected)
			{
				_Engine = new csAgora();
				_Engine.System.SilentRunning=true;
				_connectionError = "";
                Console.WriteLine("Connecting To Engine");
                if (!_Engine.System.SessionStart(csEngineConstants.LS_APPLICATION.IS_FENTENO_QUERY_SERVICES, ref _connectionError, _connectionString, @"Athena/"+System.Net.Dns.GetHostName()))
				{
                    
                    return false;
				}				
			}

            // Reached only when a session already existed or SessionStart succeeded.
            _connected = true;
			return true;
		}

		/// <summary>Login To The Configured Engine</summary>
		public bool Logon(string userName, string password)
		{
			// Logging on again as the same user is free; a different user causes the current one
			// to be logged off first.
			if (_isLoggedOn)
			{
				if (userName!=_loggedOnUser)
				{
					this.InternalLogoff();
				}
				else
				{
					return true;
				}
			}
			if (!_connected)
			{
				// The result is not checked, so a failed connect shows up when the engine is used
				// below.
				this.Connect();
			}
			
			Console.WriteLine("Logging On User '"+userName+"'");
			_logonDevError = "";
			_logonError	   = "";
            if (_Engine.Users.Logon(userName, password, csDtoUser.LS_USER_VALIDATE_MODE.NORMAL, ConnectionTimeout, ref _logonError, ref _logonDevError) != csDtoUser.LS_USER_VALIDATE.OK)
			{
				return false;
			}
				
			_fentenoError = "";
			// Fenteno is started once per engine. If it cannot start, the new logon is undone so
			// the user is not left half logged on.
			if ((!_Engine.Fenteno.System.StartDone)&&(!(_Engine.Fenteno.System.Start(ref _fentenoError))))
			{
				_Engine.Users.Logoff(userName, ref _logonError, ref _logonDevError);
				return false;
			}

			_isLoggedOn  = true;
			_loggedOnUser = userName;
            _inUse = true;
			return true;
		}


        /// <summary>
        /// Logs Off The User
        /// </summary>
        public void Logoff()
        {
            _inUse = false;            
        }

        internal void InternalLogoff()
        {
            Console.WriteLine("Logging Off User '" + _loggedOnUser + "'");
            _logonDevError = "";
            _logonError = "";
            if (_Engine != null && _Engine.Users.Logoff(_loggedOnUser, ref _logonError, ref _logonDevError))
            {
                // A successful engine logoff also shuts down the session and marks it as
                // disconnected, so the next Logon reconnects.
                Shutdown();
            }
            _loggedOnUser = "";
            _inUse = false;        
        }

        #endregion

        public csAgora Engine
        {
            get
            {
                if (!_connected)
                {
                    throw new Exception("Engine Not Connected");
                }
                return _Engine;
            }
        }

        public void Dispose()
        {
            this.InternalLogoff();
            Shutdown();
        }

        /// <summary>
        /// Shutdown errors are swallowed so that _connected is always cleared at the end.
        /// </summary>
        private void Shutdown()
        {
			try
			{
				if (_Engine.Fenteno.System.StartDone)
					{
					_fentenoError = "";
					_Engine.Fenteno.System.Shutdown(ref _fentenoError );
					}			

						
				_connectionError = "";
				_Engine.System.SessionShutdown(ref _connectionError);
			}
			catch (Exception )
			{	
			}
			_connected=false;
		}
	}
}
