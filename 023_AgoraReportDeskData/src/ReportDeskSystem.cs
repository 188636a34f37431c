using System;
using System.Data;
using System.Data.OleDb;
using System.Data.SqlClient;
using System.Security.Cryptography;
using System.Data.OracleClient;

using Agora.ReportDesk.Common ;

namespace Agora.ReportDesk.Data
{
	/// <summary>
	/// This class is used to allow ReportDesk to authenticate and manage users.  It also has methods to manage
	/// computer connections to the ReportDesk database.
	/// </summary>
	public sealed class ReportDeskSystem
	{
		// the mask returned by the _getSecurityViewMask method is seperated into segments of integers.  The size of each integer is defined below (32 bits)
		private const int SECVIEW_SEGMENT_COUNT = 9 ;
		// the size of each integer of the array
		private const int SECVIEW_SEGMENT_BITS = 32 ;
		// the prefix identifying each settings that relates to a bit position in the mask
		private const string SECVIEW_REG_BIT_KEY_PREFIX_TAG = "AGSECV-1-" ;
		// the prefix identifying deleting history records
		private const string SECVIEW_REG_DELETE_HISTORY_KEY_PREFIX_TAG = "AGSECV-0-DELETE_HISTORY" ;
		// the buffer delimimiter used
		private const string SECVIEW_REG_BUFFER_SEP = "<|" ;
		// the user code identifier
		private const string SECVIEW_REG_USER_CODE_TAG = "U]" ;
		// the profile code identifier
		private const string SECVIEW_REG_PROFILE_CODE_TAG = "P]" ;
		// the position of the everyone bit
		private const int SECVIEW_SEGMENT_BIT_POS_EVERYONE = 0 ; // as we are fixing the first bit
		// the position of the admin bit
		private const int SECVIEW_SEGMENT_BIT_POS_ADMIN = 1 ;
		// the maximum bits available
		private const int SECVIEW_BITS_MAX = 288 ;

		private const string PASSWORD_MANDATORY_TAG = "{PM}";
		private const string PASSWORD_EXPIRY_DAYS_TAG = "{EP";
		private const string PASSWORD_COMPLEX_TAG = "{PX}";
		private const string PASSWORD_FORCE_CHANGE_TAG = "{PF}";
		private const string PASSWORD_MIN_LENGTH_TAG = "{PL:";
		private const string PASSWORD_CRC_TAG = "{CR:";
		private const int    PASSWORD_MIN_LENGTH = 4;

		private const string SESSIONCOUNT_PREFIX = "AGRDSC-" ;

		private const string SQLSERVER_SERIAL_TIME = "substring(cast((10000 + datepart(yyyy,getdate())) as varchar),2,4) + substring(cast((100 + datepart(mm,getdate())) as varchar),2,2) + substring(cast((100 + datepart(dd,getdate())) as varchar),2,2) + substring(cast((100 + datepart(hh,getdate())) as varchar),2,2) + substring(cast((100 + datepart(mi,getdate())) as varchar),2,2) + substring(cast((100 + datepart(ss,getdate())) as varchar),2,2)" ;
		private const string SQLSERVER_SERIAL_TIME_EXPIRE = "substring(cast((10000 + datepart(yyyy,dateadd(mi,-CAST(DAT_TEXT2 as int),getdate()))) as varchar),2,4) + substring(cast((100 + datepart(mm,dateadd(mi,-CAST(DAT_TEXT2 as int),getdate()))) as varchar),2,2) + substring(cast((100 + datepart(dd,dateadd(mi,-CAST(DAT_TEXT2 as int),getdate()))) as varchar),2,2)"
			+ "+ substring(cast((100 + datepart(hh,dateadd(mi,-CAST(DAT_TEXT2 as int),getdate()))) as varchar),2,2) + substring(cast((100 + datepart(mi,dateadd(mi,-CAST(DAT_TEXT2 as int),getdate()))) as varchar),2,2) + substring(cast((100 + datepart(ss,dateadd(mi,-CAST(DAT_TEXT2 as int),getdate()))) as varchar),2,2)" ;
		private const string ORACLE_CHANGE_DATE_FORMAT = "ALTER SESSION SET NLS_DATE_FORMAT = 'YYYYMMDDHH24MISS'" ;

		private const string MYSQL_SERIAL_TIME = "CONCAT(SUBSTRING(CAST((10000 + YEAR(CURDATE())) AS CHAR),2,4) , SUBSTRING(CAST((100 + MONTH(CURDATE())) AS CHAR),2,2) , SUBSTRING(CAST((100 + DAY(CURDATE())) AS CHAR),2,2) , SUBSTRING(CAST((100 + HOUR(CURTIME())) AS CHAR),2,2) , SUBSTRING(CAST((100 + MINUTE(CURTIME())) AS CHAR),2,2) , SUBSTRING(CAST((100 + SECOND(CURTIME())) AS CHAR),2,2))";
		private const string MYSQL_SERIAL_TIME_EXPIRE = "CONCAT(SUBSTRING(CAST((10000 + YEAR(DATE_SUB(CURDATE(),INTERVAL CAST(DAT_TEXT2 AS SIGNED) MINUTE))) AS CHAR),2,4) , SUBSTRING(CAST((100 + MONTH(DATE_SUB(CURDATE(),INTERVAL CAST(DAT_TEXT2 AS SIGNED) MINUTE))) AS CHAR),2,2) , SUBSTRING(CAST((100 + DAY(DATE_SUB(CURDATE(),INTERVAL CAST(DAT_TEXT2 AS SIGNED) MINUTE))) AS CHAR),2,2) , SUBSTRING(CAST((100 + HOUR(DATE_SUB(CURTIME(),INTERVAL CAST(DAT_TEXT2 AS SIGNED) MINUTE))) AS CHAR),2,2) , SUBSTRING(CAST((100 + MINUTE(DATE_SUB(CURTIME(),INTERVAL CAST(DAT_TEXT2 AS SIGNED) MINUTE))) AS CHAR),2,2) , SUBSTRING(CAST((100 + SECOND(DATE_SUB(CURTIME(),INTERVAL CAST(DAT_TEXT2 AS SIGNED) MINUTE))) AS CHAR),2,2))";
		private const int DemoDays = 90 ;
		private const int DemoSeq = -1034; //all numbers in demo mode are manipulated by this number

		// the seed used to create the internal publishing user
		private const string PUBLISHING_USER_SEED = "<publishing-user-seed>" ;
		// the seed used to read the demo information blob
		private const string DEMO_BLOB_SEED = "<demo-blob-seed>" ;
		
		#region DEBUG MODE - NOT FOR PUBLIC USE

		/// <summary>
		/// Gets/Sets whether or not SQL debugging is enabled.
		/// </summary>
		private static bool _debugSQLMode = false ;
		public static bool DebugSQLMode 
		{
			set 
			{
				_debugSQLMode = value ;
			}
			get 
			{
				return _debugSQLMode ;
			}
		}

		private static void HandleDebugSQLMode(IDbCommand command, string message)
		{
			
			HandleDebugSQLMode(command, ReportDeskAccess.ResourceManager.GetString("NetEnterpriseDebuggerTitle"), message);
		}

		private static void HandleDebugSQLMode(IDbCommand command, string title, string message)
		{
			if(!_debugSQLMode) {return;}

			command.CommandText = Agora.ReportDesk.Common.Debugging.ReportDeskSQLDebugger.ShowDialog(command.CommandText, title, message);
		}
		#endregion
	
		#region Core Methods ...

		/// <summary>
		/// Logs a message (with options) to the ReportDesk database.  If any error occurs, no action is taken.
		/// </summary>
		/// <param name="Key">The key of the log</param>
		/// <param name="catgory">The category id of the log.</param>
		/// <param name="message">The message text to be stored.</param>
		/// <param name="who">The user whom triggered the initial event.</param>
		/// <param name="when">WHen when the initial event occurred (can be formatted).</param>
		/// <param name="fromWhere">The deckstation name which triggered the event.</param>
		/// 
		public static void logMessage(string Key, int catgory, string message, string who, string when, string fromWhere)
		{
			System.Data.IDbConnection conSys = null ;
			System.Data.IDbCommand cmdSys = null ;

			try
			{
				// if any error occurs it must use a seperate try...catch
				// block so it won't bubble upto the caller
				ReportDeskAccess.CheckAccess() ;

				// get a connection
				conSys = ReportDeskAccess.GetConnection() ;
				
				// create a command
				cmdSys = conSys.CreateCommand() ;
				// this is a text command
				cmdSys.CommandType = System.Data.CommandType.Text;
				cmdSys.CommandText = "INSERT INTO " + ReportDeskAccess.REPORTDESK_TABLE_SYSTEM ;

				cmdSys.CommandText += " VALUES (" ;

				// key
				cmdSys.CommandText += quoteLogText(Key) + "," ;

				// category id
				cmdSys.CommandText += catgory + "," ;
				
				// message
				if ( message.Length > 100 )
					cmdSys.CommandText += quoteLogText(message.Substring(0,100)) + "," ;
				else
					cmdSys.CommandText += quoteLogText(message) + "," ;
				// who
				if ( who.Length > 40 )
					cmdSys.CommandText += quoteLogText(who.Substring(0,40)) + "," ;
				else
					cmdSys.CommandText += quoteLogText(who) + "," ;
				
				// when
				if ( when.Length > 40 )
					cmdSys.CommandText += quoteLogText(when.Substring(0,40)) + "," ;
				else
					cmdSys.CommandText += quoteLogText(when) + "," ;
				
				// from
				if ( fromWhere.Length > 40 )
					cmdSys.CommandText += quoteLogText(fromWhere.Substring(0,40)) ;
				else
					cmdSys.CommandText += quoteLogText(fromWhere) ;

				cmdSys.CommandText +=  ")";
				
				HandleDebugSQLMode(cmdSys, ReportDeskAccess.ResourceManager.GetString("Debug_LogMessage"));

				// run the insert command
				cmdSys.ExecuteNonQuery();
			}
				// if it fails, ignore it
			catch(Exception)
			{
			}
				// always cleanup - no matter what
			finally
			{
				if(cmdSys != null) {cmdSys.Dispose() ;}
				if(conSys != null) {conSys.Close() ;}
			}
		}

		private static string quoteLogText(string value)
		{
			return "'" + (value == null ? "" : value.Replace("'", "''")) + "'" ;
		}

		/// <summary>
		/// Validates the hashed password, using the parsed hashed password and username
		/// </summary>
		/// <param name="userName"></param>
		/// <param name="hashedPassword"></param>
		/// <returns></returns>
		public static bool validateHashedPassword(string userName, string hashedPassword)
		{
			System.Data.IDbConnection conSys = null ;
			System.Data.IDbCommand cmdSys = null ;
			try
			{
				ReportDeskAccess.CheckAccess() ;
				conSys = ReportDeskAccess.GetConnection() ;
				
				// create a command
				cmdSys = conSys.CreateCommand() ;
				// this is a text command
				cmdSys.CommandType = System.Data.CommandType.Text;

				cmdSys.CommandText = "SELECT DAT_TEXT2 FROM " + ReportDeskAccess.REPORTDESK_TABLE_SYSTEM ;
				cmdSys.CommandText += " WHERE KEY_ID like 'AGUSR-DEF-%'" ;
				if (ReportDeskAccess.Hint == ReportDeskDBHints.Oracle)
					cmdSys.CommandText += " AND upper(SUBSTR(KEY_ID,11,40)) = '" + userName.ToUpper().Replace("'", "''") + "'" ;
				else
					cmdSys.CommandText += " AND upper(substring(KEY_ID,11,40)) = '" + userName.ToUpper().Replace("'", "''") + "'" ;

				HandleDebugSQLMode(cmdSys, ReportDeskAccess.ResourceManager.GetString("Debug_ValidateHashUser").Replace("%%1", userName));
			
				System.Data.IDataReader dtReader = cmdSys.ExecuteReader(CommandBehavior.SingleRow);

				if (!dtReader.Read())
				{
					// user not found
					throw new Exception("Failed To Find User") ;
				}

				string storedPassword = ((string)dtReader["DAT_TEXT2"]).Trim() ;
				string testHash = ReportDeskCommon.HashValue(
					userName.ToUpper() + "." + 
					ReportDeskCommon.DecryptPWD(storedPassword, ReportDeskQueries.SEED_PWD));

				return testHash.Equals(hashedPassword) ;
			}
			finally
			{
				if(cmdSys != null) {cmdSys.Dispose() ;}
				if(conSys != null) {conSys.Close() ;}
			}
		}

		/// <summary>
		/// Validates a visionUser - note this cant tell if a user has set the vision user flags since there is no way for the function to know whether its being called within a vision session or a pure report desk session
		/// </summary>
		/// <param name="userName">The username</param>
		/// <param name="password">The password if isHashedPassword is false or an MD5 hashed version of userName.Password.  Cretain logon modes will ignore this value.</param>
		/// <param name="isHashedPassword">true if the password passed is a hashed version</param>
		/// <param name="logonMode">the logon mode</param>
		/// <param name="profile">The profile</param>
		/// <param name="secMask">The security mask</param>
		/// <param name="isAdmin">true if this user is an admin user</param>
		/// <param name="hashPassword">This is the MD5 version of userName.Password.  This is always calculated server-side whether isHashedPassword is true or false.  This is an out value and is only of use when isHashedPassword is false</param>
		/// <param name="storedUserName">the username thats returned in this call - this is basically a convinent way to return the case of the user name the user enters and NOT their operator gen_lib</param>
		/// <param name="realPassword">This returns the actual password stored on the server</param>
		public static void validateUser(string userName, string password, bool isHashedPassword, LogonMode logonMode, out string profile, out int[] secMask, out bool isAdmin, out string hashPassword, out string storedUserName, out string realPassword )
		{	
			
				Agora.GlobalSecurity.Authentication.Authentication auth;
			switch(logonMode)
			{
				case LogonMode.IsGlobal:
					auth = new Agora.GlobalSecurity.Authentication.Authentication();
					interalValidateUser(auth.getVisionUser(userName, password), "", isHashedPassword, LogonMode.IsGlobal, out profile, out secMask, out isAdmin, out hashPassword, out storedUserName, out realPassword);
					break;
				case LogonMode.IsVision:
					interalValidateUser(userName, password, isHashedPassword, LogonMode.IsVision, out profile, out secMask, out isAdmin, out hashPassword, out storedUserName, out realPassword);
					break;				
				default:
				interalValidateUser(userName, password, isHashedPassword, LogonMode.IsVision, out profile, out secMask, out isAdmin, out hashPassword, out storedUserName, out realPassword);
					break;				

			}
			
		}

		/// <summary>
		/// Validates a visionUser
		/// </summary>
		/// <param name="userName">The username</param>
		/// <param name="password">The password if isHashedPassword is false or an MD5 hashed version of userName.Password.  Cretain logon modes will ignore this value.</param>
		/// <param name="isHashedPassword">true if the password passed is a hashed version</param>
		/// <param name="profile">The profile</param>
		/// <param name="secMask">The security mask</param>
		/// <param name="isAdmin">true if this user is an admin user</param>
		/// <param name="hashPassword">This is the MD5 version of userName.Password.  This is always calculated server-side whether isHashedPassword is true or false.  This is an out value and is only of use when isHashedPassword is false</param>
		/// <param name="storedUserName">the username thats returned in this call - this is basically a convinent way to return the case of the user name the user enters and NOT their operator gen_lib</param>
		/// <param name="realPassword">This returns the actual password stored on the server</param>
		public static void validateUser(string userName, string password, bool isHashedPassword, out string profile, out int[] secMask, out bool isAdmin, out string hashPassword, out string storedUserName, out string realPassword )
		{	
			interalValidateUser(userName, password, isHashedPassword, LogonMode.IsVision, out profile, out secMask, out isAdmin, out hashPassword, out storedUserName, out realPassword);
		}

		private static void interalValidateUser(string userName, string password, bool isHashedPassword, LogonMode logonMode, out string profile, out int[] secMask, out bool isAdmin, out string hashPassword, out string storedUserName, out string realPassword )
		{
			System.Data.IDbConnection conSys = null ;
			System.Data.IDbCommand cmdSys = null ;
			try
			{
				// get a connection
				ReportDeskAccess.CheckAccess() ;
				conSys = ReportDeskAccess.GetConnection() ;
				
				// create a command
				cmdSys = conSys.CreateCommand() ;
				// this is a text command
				cmdSys.CommandType = System.Data.CommandType.Text;

				cmdSys.CommandText = "SELECT * FROM " + ReportDeskAccess.REPORTDESK_TABLE_SYSTEM ;
				cmdSys.CommandText += " WHERE KEY_ID like 'AGUSR-DEF-%'" ;
				if (ReportDeskAccess.Hint == ReportDeskDBHints.Oracle)
					cmdSys.CommandText += " AND upper(SUBSTR(KEY_ID,11,100)) = '" + userName.ToUpper().Replace("'", "''") + "'" ;
				else
					cmdSys.CommandText += " AND upper(substring(KEY_ID,11,100)) = '" + userName.ToUpper().Replace("'", "''") + "'" ;

				HandleDebugSQLMode(cmdSys, "Validating User " + userName);				
			
				System.Data.IDataReader dtReader = cmdSys.ExecuteReader(CommandBehavior.SingleRow);
				// read connection record
				if (!dtReader.Read())
				{
					// user not found
					throw new Exception(ReportDeskAccess.ResourceManager.GetString("UserNotFound")) ;
				}
				string dbUserName = (string)dtReader["KEY_ID"] ;
				string dbPassword = ((string)dtReader["DAT_TEXT2"]).Trim() ;
				// stored password
				realPassword = dbPassword;
				string userpassword ;
				storedUserName = dbUserName.Substring(10) ;
				// if password hashed
				
				if(isHashedPassword)
				{	// decrypt it
					dbPassword = ReportDeskCommon.HashValue(
						userName.ToUpper() + "." + 
						ReportDeskCommon.DecryptPWD(dbPassword, ReportDeskQueries.SEED_PWD));

					userpassword = password;
				}
				else
				{
					// generate hash to compare to database
					userpassword = ReportDeskCommon.EncryptPWD(password, ReportDeskQueries.SEED_PWD) ;
				}

				

				// do we need to validate password?
				if(logonMode == LogonMode.IsVision)
				{
				if(dbPassword != userpassword)
				{
					throw new Exception(ReportDeskAccess.ResourceManager.GetString("PasswordInvalid")) ;
				}
				}

				
				profile = ((string)dtReader["DAT_TEXT3"]).Trim() ;
				if(profile=="")
				{
					// assume its a visitor
					profile = "Guest" ;
				}
				isAdmin = false ;
				secMask = secMaskGet(userName, profile, ref isAdmin) ;
				string udef = ((string)dtReader["DAT_TEXT4"]).Trim() ;
				dtReader.Close() ;

				if(udef.IndexOf(PASSWORD_CRC_TAG) == -1)
				{
					// this is a new record - set the crc
					cmdSys.CommandText = "UPDATE " + ReportDeskAccess.REPORTDESK_TABLE_SYSTEM ;
					cmdSys.CommandText += " SET DAT_TEXT4 = '" + 
						udef.Replace("'", "''") + 
						PASSWORD_CRC_TAG + 
						buildUserDetailsCRC(
						storedUserName, 
						ReportDeskCommon.DecryptPWD(realPassword, ReportDeskQueries.SEED_PWD),
						profile ) + 
						"}'" ;
					cmdSys.CommandText += " WHERE KEY_ID = '" + dbUserName.Replace("'", "''") + "'" ;

					HandleDebugSQLMode(cmdSys, ReportDeskAccess.ResourceManager.GetString("Debug_BuildingCRCCheck"));
					
					// add the blob
					cmdSys.ExecuteNonQuery() ;
				}
				else
				{
					// check hasnt been modified externally
					int startPos = udef.IndexOf(PASSWORD_CRC_TAG) + PASSWORD_CRC_TAG.Length ;
					string tempCRC = udef.Substring(startPos, udef.IndexOf("}", startPos) - startPos) ;
					string reCalcCRC = buildUserDetailsCRC(storedUserName, 
						ReportDeskCommon.DecryptPWD(realPassword, ReportDeskQueries.SEED_PWD),
						profile );
				
					if(tempCRC != reCalcCRC)
					{
						throw new Exception(ReportDeskAccess.ResourceManager.GetString("Err_StoredDetailsCorrupt")) ;
					}
				}
				hashPassword = isHashedPassword ? password : 
					ReportDeskCommon.HashValue(
					userName.ToUpper() + "." + password);
			}
				// any error? - handle it
			finally
			{
				// cleanup
				if(cmdSys != null) {cmdSys.Dispose() ;}
				if(conSys != null) {conSys.Close() ;}
			}
		}

		/// <summary>
		/// Gets the "server-side" time of reportdesk
		/// </summary>
		public static System.DateTime getServerTime()
		{
			System.Data.IDbConnection conSys = null ;
			System.Data.IDbCommand cmdSys = null ;
			try
			{
				System.DateTime time = System.DateTime.Now ;
				ReportDeskAccess.CheckAccess() ;
				conSys = ReportDeskAccess.GetConnection() ;
				cmdSys = conSys.CreateCommand() ;
				cmdSys.CommandType = System.Data.CommandType.Text;
				System.Data.IDataReader reader = null;
				switch(ReportDeskAccess.Hint)
				{
					case ReportDeskDBHints.Oracle:
						cmdSys.CommandText = ORACLE_CHANGE_DATE_FORMAT ;
						cmdSys.ExecuteNonQuery();
						cmdSys.CommandText = "select SYSDATE || ' ' from dual" ;
						reader = cmdSys.ExecuteReader() ;
						break ;
					case ReportDeskDBHints.SQLServer:
						cmdSys.CommandText = "SELECT " + SQLSERVER_SERIAL_TIME;
						reader = cmdSys.ExecuteReader() ;
						break;
					case ReportDeskDBHints.MYSQL:
						cmdSys.CommandText = "SELECT " + MYSQL_SERIAL_TIME;
						reader = cmdSys.ExecuteReader() ;
						break;
				}
				if(!reader.Read())
				{
					return System.DateTime.Now ;
				}
				string dtRead = reader[0].ToString() ;
				time = new System.DateTime(int.Parse(dtRead.Substring(0,4)), int.Parse(dtRead.Substring(4,2)), int.Parse(dtRead.Substring(6,2)),
					int.Parse(dtRead.Substring(8,2)), int.Parse(dtRead.Substring(10,2)), int.Parse(dtRead.Substring(12,2)));
				return time ;
			}
			finally
			{
				if(cmdSys != null) {cmdSys.Dispose() ;}
				if(conSys != null) {conSys.Close() ;}
			}
		}

		public static void getDemoExpiryInformation(out DateTime startDate, out DateTime endDate, out DateTime serverTime)
		{
			System.Data.IDbConnection conSys = null ;
			System.Data.IDbCommand cmdSys = null ;
			try
			{
				ReportDeskAccess.CheckAccess() ;
				conSys = ReportDeskAccess.GetConnection() ;
				cmdSys = conSys.CreateCommand() ;
				cmdSys.CommandText = "SELECT * FROM " + ReportDeskAccess.REPORTDESK_TABLE_BLOB + " WHERE Category=100999";
				cmdSys.CommandType = System.Data.CommandType.Text;

				HandleDebugSQLMode(cmdSys, ReportDeskAccess.ResourceManager.GetString("Debug_GettingDemoInfo"));
				
				System.Data.IDataReader reader = cmdSys.ExecuteReader() ;
				if(!reader.Read())
				{
					reader.Dispose() ;
					throw new Exception(ReportDeskAccess.ResourceManager.GetString("Err_CannotFindDemoEntry")) ;
				}
				int blobID = int.Parse(reader["BlobID"].ToString()) ;
				reader.Dispose() ;

				ReportDeskBlob foundBlob = ReportDeskData.GetBlob(blobID, 100999, ReportDeskUser.generatePublishingUser(PUBLISHING_USER_SEED, "admin", "admin")) ;
				int foundCRC = foundBlob.Other ;
				byte[] buffer = foundBlob.GetBinaryData(DEMO_BLOB_SEED) ;
				string demoInfo = System.Text.Encoding.Unicode.GetString(buffer);
				int crcCalc = demoInfo.GetHashCode() + buffer.Length ;
				if(crcCalc != foundCRC)
				{
					throw new Exception(ReportDeskAccess.ResourceManager.GetString("Err_DemoModeCRCFailed")) ;
				}
				
				string[] items = demoInfo.Split('\t') ;
				if(items.Length != 2)
				{
					throw new Exception(ReportDeskAccess.ResourceManager.GetString("Err_DemoModeDataBad")) ;
				}
				demoInfo = items[0] ;
				foundCRC = int.Parse(items[1]) ;
				foundCRC -= demoInfo.GetHashCode() ;
				demoInfo = ReportDeskCommon.DecryptPWD(demoInfo, ReportDeskQueries.SEED_PWD) ;
				
				if(foundCRC != demoInfo.GetHashCode())
				{
					throw new Exception(ReportDeskAccess.ResourceManager.GetString("Err_DemoModeCRCFailed")) ;
				}
				items = demoInfo.Split(',') ;
				if(items.Length != 6)
				{
					throw new Exception(ReportDeskAccess.ResourceManager.GetString("Err_DemoModeDataBad")) ;
				}
				
				
				startDate = new DateTime(int.Parse(items[0]), int.Parse(items[1]), int.Parse(items[2]), 0, 0, 0, 0) ;
				endDate = new DateTime(int.Parse(items[3]), int.Parse(items[4]), int.Parse(items[5]), 23, 59, 59, 0) ;
				try
				{
					serverTime = getServerTime() ;
				}
				catch(Exception)
				{
					serverTime = System.DateTime.Now ;
				}
			}
			finally
			{
				if(cmdSys != null) {cmdSys.Dispose() ;}
				if(conSys != null) {conSys.Close() ;}
			}
		}

		private static void enterDemoState()
		{
			System.Data.IDbConnection conSys = null ;
			System.Data.IDbCommand cmdSys = null ;
			try
			{
				ReportDeskAccess.CheckAccess() ;
				conSys = ReportDeskAccess.GetConnection() ;
				cmdSys = conSys.CreateCommand() ;
				// this is a text command
				cmdSys.CommandText = "SELECT * FROM " + ReportDeskAccess.REPORTDESK_TABLE_BLOB + " WHERE Category=100999";
				cmdSys.CommandType = System.Data.CommandType.Text;
				System.Data.IDataReader reader = cmdSys.ExecuteReader() ;
				if(reader.Read())
				{
					reader.Dispose() ;
					return ;
				}
				reader.Dispose() ;
				DateTime today = getServerTime() ;
				DateTime later = today.AddDays(DemoDays) ;
				
				string demoInfo = "" ;
				demoInfo += today.Year + "," ;
				demoInfo += today.Month + "," ;
				demoInfo += today.Day + "," ;
				demoInfo += later.Year + "," ;
				demoInfo += later.Month + "," ;
				demoInfo += later.Day ;
				int crc = demoInfo.GetHashCode() ;
				demoInfo = ReportDeskCommon.EncryptPWD(demoInfo, ReportDeskQueries.SEED_PWD) ;
				crc += demoInfo.GetHashCode() ;
				demoInfo = demoInfo + "\t" + crc ;
				
				
				byte[] buffer = System.Text.Encoding.Unicode.GetBytes(demoInfo) ;
				
				ReportDeskBlob blob = new ReportDeskBlob(100999, ReportDeskBlob.MediaTypes.UncompressedFile, buffer, demoInfo.GetHashCode()+buffer.Length) ;
				ReportDeskData.AddBlob(blob, ReportDeskUser.generatePublishingUser(PUBLISHING_USER_SEED, "admin", "admin")) ;

			}
			finally
			{
				if(cmdSys != null) {cmdSys.Dispose() ;}
				if(conSys != null) {conSys.Close() ;}
			}
		}

		/// <summary>
		/// returns true if reportdesk is attached to a demo database
		/// </summary>
		public static bool isInDemoMode()
		{
			System.Data.IDbConnection conSys = null ;
			System.Data.IDbCommand cmdSys = null ;
			try
			{
				// no need to call CheckAccess - since this is how we decide whether
				// to ask the user for clience serial number etc...is't obvious that
				// if they are newly attached to a database we wont find anything....
				conSys = ReportDeskAccess.GetConnection() ;
				cmdSys = conSys.CreateCommand() ;
				// this is a text command
				cmdSys.CommandType = System.Data.CommandType.Text;

				// read the info
				cmdSys.CommandText = "select DAT_TEXT1 AS LICENSEE ,DAT_TEXT2 AS EXPIRY_DATE,DAT_TEXT3 AS SERIAL_KEY from " +
					ReportDeskAccess.REPORTDESK_TABLE_SYSTEM + " WHERE KEY_ID = 'AGSXM-9999-011-001'" ;

				HandleDebugSQLMode(cmdSys, ReportDeskAccess.ResourceManager.GetString("Debug_CheckingForDemoMode"));

				System.Data.IDataReader dtReader = cmdSys.ExecuteReader() ;

				if(!dtReader.Read())
				{
					// serial key not set - we are demo mode
					enterDemoState();
					return true;
				}
				return false;
			}
			finally
			{
				if(cmdSys != null) {cmdSys.Dispose() ;}
				if(conSys != null) {conSys.Close() ;}
			}
		}


		/// <summary>
		/// returns expiry date and licensee
		/// </summary>
		public static void getExpiryDate(out string licensee, out DateTime expiryDate, out string serialKey)
		{
			System.Data.IDbConnection conSys = null ;
			System.Data.IDbCommand cmdSys = null ;
			try
			{
				conSys = ReportDeskAccess.GetConnection() ;
				cmdSys = conSys.CreateCommand() ;
				// this is a text command
				cmdSys.CommandType = System.Data.CommandType.Text;

				// read the info
				cmdSys.CommandText = "select DAT_TEXT1 AS LICENSEE ,DAT_TEXT2 AS EXPIRY_DATE,DAT_TEXT3 AS SERIAL_KEY from " +
					ReportDeskAccess.REPORTDESK_TABLE_SYSTEM + " WHERE KEY_ID = 'AGSXM-9999-011-001'" ;

				HandleDebugSQLMode(cmdSys, ReportDeskAccess.ResourceManager.GetString("Debug_GettingExpiryDate"));

				System.Data.IDataReader dtReader = cmdSys.ExecuteReader() ;

				if(!dtReader.Read())
				{
					// serial key not set - we are demo mode
					throw new Exception(ReportDeskAccess.ResourceManager.GetString("InDemoMode")) ;
				}
				licensee = dtReader["LICENSEE"].ToString() ;
				expiryDate = DateTime.Parse(dtReader["EXPIRY_DATE"].ToString()) ;
				serialKey = dtReader["SERIAL_KEY"].ToString() ;
			}
			finally
			{
				if(cmdSys != null) {cmdSys.Dispose() ;}
				if(conSys != null) {conSys.Close() ;}
			}
		}

		/// <summary>
		/// returns the warning days and software supplier
		/// </summary>
		public static void getWarningInformation(out int warningDays, out string softwareSupplier)
		{
			System.Data.IDbConnection conSys = null ;
			System.Data.IDbCommand cmdSys = null ;
			try
			{
				conSys = ReportDeskAccess.GetConnection() ;
				cmdSys = conSys.CreateCommand() ;
				// this is a text command
				cmdSys.CommandType = System.Data.CommandType.Text;

				// read the info
				cmdSys.CommandText = "select DAT_LONG AS WARNING_DAYS , DAT_TEXT1 AS SOFTWARE_SUPPLIER from " +
					ReportDeskAccess.REPORTDESK_TABLE_SYSTEM + " WHERE KEY_ID = 'AGSXM-9999-011-002'" ;

				HandleDebugSQLMode(cmdSys, ReportDeskAccess.ResourceManager.GetString("Debug_GettingWarningInfo"));

				System.Data.IDataReader dtReader = cmdSys.ExecuteReader() ;

				if(!dtReader.Read())
				{
					// serial key not set - we are demo mode
					throw new Exception(ReportDeskAccess.ResourceManager.GetString("InDemoMode")) ;
				}
				warningDays = int.Parse(dtReader["WARNING_DAYS"].ToString()) ;
				softwareSupplier = dtReader["SOFTWARE_SUPPLIER"].ToString() ;
			}
			finally
			{
				if(cmdSys != null) {cmdSys.Dispose() ;}
				if(conSys != null) {conSys.Close() ;}
			}
		}

		/// <summary>
		/// returns true if reportdesk is allocated to the specified user, otherwise false
		/// </summary>
		/// <returns></returns>
		public static bool isUserAssignedToReportDesk(ReportDeskUser user)
		{
			System.Data.IDbConnection conSys = null ;
			System.Data.IDbCommand cmdSys = null ;
			try
			{
				conSys = ReportDeskAccess.GetConnection() ;
				cmdSys = conSys.CreateCommand() ;
				// this is a text command
				cmdSys.CommandType = System.Data.CommandType.Text;

				// read the info
				cmdSys.CommandText = "SELECT KEY_ID FROM " + ReportDeskAccess.REPORTDESK_TABLE_SYSTEM ;
				cmdSys.CommandText += " WHERE KEY_ID Like 'AGSXU-9999-002-000:%'" ;
				
				HandleDebugSQLMode(cmdSys, ReportDeskAccess.ResourceManager.GetString("Debug_CheckingUserAllocation"));

				System.Data.IDataReader dtReader = cmdSys.ExecuteReader() ;

				string userCode ;

				while(dtReader.Read())
				{
					userCode = (string)dtReader["KEY_ID"];

					if(userCode.Substring(19).ToUpper().Trim() == user.UserName.ToUpper().Trim()) 
					{
						cmdSys.Dispose();
						return true;
					}
				}

				// user not allocated
				throw new Exception(ReportDeskAccess.ResourceManager.GetString("UserNotAllocated").Replace("%%1", user.UserName)) ;
			}
			finally
			{
				if(cmdSys != null) {cmdSys.Dispose() ;}
				if(conSys != null) {conSys.Close() ;}
			}
		}

		#endregion Core Methods

		#region Sec View ...

		/// <summary>
		/// Gets a list of security views defined in the database.
		/// </summary>
		public static System.Collections.Generic.List<string> getSecurityViewList()
		{
			// for robustness, append the connection on the end
			System.Data.IDbConnection cn = ReportDeskAccess.GetConnection() ;
			System.Data.IDbCommand cmd = null ;
			try
			{
				ReportDeskAccess.CheckAccess() ;

				System.Collections.Generic.List<string> retList = new System.Collections.Generic.List<string>();
				
				// get a command
				cmd = cn.CreateCommand() ;
				// this is a text command
				cmd.CommandType = System.Data.CommandType.Text;
				cmd.CommandText = "SELECT DAT_TEXT1 FROM " + ReportDeskAccess.REPORTDESK_TABLE_SYSTEM ;
				cmd.CommandText += " WHERE KEY_ID LIKE ('" + SECVIEW_REG_BIT_KEY_PREFIX_TAG + "%') AND DAT_LONG>0" ;

				HandleDebugSQLMode(cmd, ReportDeskAccess.ResourceManager.GetString("Debug_GettingSecList"));
				
				System.Data.IDataReader rd = cmd.ExecuteReader() ;
				while(rd.Read())
					retList.Add(((string)rd["DAT_TEXT1"]).TrimEnd()) ;
				return retList;
			}
			finally
			{
				if(cmd != null) { cmd.Dispose() ; }
				cn.Close() ;
			}
		}

		#endregion

		#region Password functions ...
		/// <summary>
		/// Performs a password change expiry check against the supplied ReportDeskUser instance.
		/// </summary>
		/// <param name="user">ReportDeskUser representing the user in question.</param>
		/// <returns>True if the password has expired or false if still valid.</returns>
		public static bool isPasswordChangeRequired(ReportDeskUser user)
		{
			System.Data.IDbConnection conSys = null ;
			System.Data.IDbCommand cmdSys = null ;
			try
			{
				ReportDeskAccess.CheckAccess() ;
				if(!user.isValidUser)
				{
					throw new Exception("Invalid User") ;
				}
				
				conSys = ReportDeskAccess.GetConnection() ;
				cmdSys = conSys.CreateCommand() ;
				cmdSys.CommandType = System.Data.CommandType.Text;
				cmdSys.CommandText = "SELECT * FROM " + ReportDeskAccess.REPORTDESK_TABLE_SYSTEM + " WHERE KEY_ID='AGUSR-DEF-" + user.UserName.Replace("'", "''") + "'" ;

				HandleDebugSQLMode(cmdSys, ReportDeskAccess.ResourceManager.GetString("Debug_CheckingForPasswordChange"));
				
				System.Data.IDataReader dtReader = cmdSys.ExecuteReader() ;
				if(!dtReader.Read())
				{
					throw new Exception(ReportDeskAccess.ResourceManager.GetString("Err_NoPwdInfo")) ;
				}
				string dat_udef = (string)dtReader["DAT_TEXT4"] ;
				// check if password is set to force a change?
				if(dat_udef.IndexOf(PASSWORD_FORCE_CHANGE_TAG) != -1) 
				{
					dtReader.Close() ;
					return true ;
				}
				string expiryDate = dtReader["DAT_LONG"].ToString() ;
				// do we have an expiry date?
				if(int.Parse(expiryDate) > 0)
				{
					// needs to be at least after 01-01-1980
					DateTime date = new DateTime(int.Parse(expiryDate.Substring(0,4)), int.Parse(expiryDate.Substring(4,2)), int.Parse(expiryDate.Substring(6,2)), 0, 0, 0, 0) ;

					if(date.Year>1980)
					{
						// is it expired?
						if(date.Ticks < System.DateTime.Now.Ticks)
						{
							dtReader.Close() ;
							return true ;
						}
					}
				}
				return false ;
			}
			finally
			{
				if(cmdSys != null) {cmdSys.Dispose() ;}
				if(conSys != null) {conSys.Close() ;}
			}
		}
		#endregion Password functions

		#region Network Restriction Methods ...

		/// <summary>
		/// connects to the database and triggers the the heartbeat for a specific computer.  This is only called
		/// by the ReportDesk service, and must be called every x seconds (as specified in the update frequency) otherwise
		/// sessions to that computer will be cut
		/// </summary>
		/// <param name="computerName">the computer in question - as it was registered</param>
		/// 
		public static void fireServerHeartBeat(string computerName)
		{
			System.Data.IDbConnection conSys = null ;
			System.Data.IDbCommand cmdSys = null ;
			try
			{
				int res ;
				ReportDeskAccess.CheckAccess() ;
				// get the connection
				conSys = ReportDeskAccess.GetConnection() ;

				// get a command
				cmdSys = conSys.CreateCommand() ;
				// this is a text command
				cmdSys.CommandType = System.Data.CommandType.Text;

				// handle the update
				res = 0;
				switch(ReportDeskAccess.Hint)
				{
					case ReportDeskDBHints.Oracle:
						cmdSys.CommandText = ORACLE_CHANGE_DATE_FORMAT ;
						cmdSys.ExecuteNonQuery();
						cmdSys.CommandText = "UPDATE " + ReportDeskAccess.REPORTDESK_TABLE_SYSTEM + " SET DAT_TEXT3=SYSDATE WHERE KEY_ID Like '" + SESSIONCOUNT_PREFIX + "%' AND DAT_TEXT1='" + computerName.Replace("'","''") + "'";
						res = cmdSys.ExecuteNonQuery() ;
						cmdSys.CommandText = "commit";
						cmdSys.ExecuteNonQuery() ;
						break ;
					case ReportDeskDBHints.SQLServer:
						cmdSys.CommandText = "UPDATE " + ReportDeskAccess.REPORTDESK_TABLE_SYSTEM + 
							" SET DAT_TEXT3=" + SQLSERVER_SERIAL_TIME + 
							" WHERE KEY_ID Like '" + SESSIONCOUNT_PREFIX + "%' AND DAT_TEXT1='" + computerName.Replace("'","''") + "'";
						res = cmdSys.ExecuteNonQuery() ;
						break;
					case ReportDeskDBHints.MYSQL:
						cmdSys.CommandText = "UPDATE " + ReportDeskAccess.REPORTDESK_TABLE_SYSTEM + 
							" SET DAT_TEXT3=" + MYSQL_SERIAL_TIME + 
							" WHERE KEY_ID Like '" + SESSIONCOUNT_PREFIX + "%' AND DAT_TEXT1='" + computerName.Replace("'","''") + "'";
						res = cmdSys.ExecuteNonQuery() ;
						break;
				}

				if(res == 0)
				{
					throw new Exception(ReportDeskAccess.ResourceManager.GetString("Err_FailedHeartBeatUpdate")) ;
				}
			}
			finally
			{
				if(cmdSys != null) {cmdSys.Dispose() ;}
				if(conSys != null) {conSys.Close() ;}
			}
		}

		/// <summary>
		/// purges any computer registered as having a connection - its hearbeat hasnt been updated in a while. This 
		/// allows the server to terminate open sessions automatically which havnt been properly closed down
		/// </summary>
		/// 
		public static void purgeExpiredServers()
		{
			System.Data.IDbConnection conSys = null ;
			System.Data.IDbCommand cmdSys = null ;
			try
			{
				ReportDeskAccess.CheckAccess() ;
				// get the connection
				conSys = ReportDeskAccess.GetConnection() ;
				// get a command
				cmdSys = conSys.CreateCommand() ;
				
				// this is a text command
				cmdSys.CommandType = System.Data.CommandType.Text;

				switch(ReportDeskAccess.Hint)
				{
					case ReportDeskDBHints.Oracle:
						cmdSys.CommandText = ORACLE_CHANGE_DATE_FORMAT ;
						cmdSys.ExecuteNonQuery();
						cmdSys.CommandText = "DELETE FROM " + ReportDeskAccess.REPORTDESK_TABLE_SYSTEM + " WHERE KEY_ID Like '" + SESSIONCOUNT_PREFIX + "%' AND DAT_TEXT3 < (SYSDATE - DAT_TEXT2/1440)" ;
						cmdSys.ExecuteNonQuery() ;
						cmdSys.CommandText = "commit";
						cmdSys.ExecuteNonQuery() ;
						break ;
					case ReportDeskDBHints.SQLServer:
						cmdSys.CommandText = "DELETE FROM " + ReportDeskAccess.REPORTDESK_TABLE_SYSTEM + 
							" WHERE KEY_ID Like '" + SESSIONCOUNT_PREFIX + "%' AND " +
							SQLSERVER_SERIAL_TIME_EXPIRE + " > DAT_TEXT3" ;
						cmdSys.ExecuteNonQuery() ;
						break;
					case ReportDeskDBHints.MYSQL:
						cmdSys.CommandText = "DELETE FROM " + ReportDeskAccess.REPORTDESK_TABLE_SYSTEM + 
							" WHERE KEY_ID Like '" + SESSIONCOUNT_PREFIX + "%' AND " +
							MYSQL_SERIAL_TIME_EXPIRE + " > DAT_TEXT3" ;
						cmdSys.ExecuteNonQuery() ;
						break;
				}
			}
			finally
			{
				if(conSys != null) {conSys.Close() ;}
				if(cmdSys != null) {cmdSys.Dispose() ;}
			}
		}

		/// <summary>
		/// Gets current information about connected machines
		/// </summary>
		/// <returns></returns>
		public static System.Collections.Generic.List<string> getServerInformation()
		{
			System.Data.IDbConnection conSys = null ;
			System.Data.IDbCommand cmdSys = null ;
			try
			{
				System.Collections.Generic.List<string> returnArray = new System.Collections.Generic.List<string>() ;
				ReportDeskAccess.CheckAccess() ;
				// get the connection
				conSys = ReportDeskAccess.GetConnection() ;

				// get a command
				cmdSys = conSys.CreateCommand() ;
				// this is a text command
				cmdSys.CommandType = System.Data.CommandType.Text;
				cmdSys.CommandText = "SELECT * FROM " + ReportDeskAccess.REPORTDESK_TABLE_SYSTEM + " WHERE KEY_ID LIKE '" + SESSIONCOUNT_PREFIX + "%'" ;

				System.Data.IDataReader rd = cmdSys.ExecuteReader() ;
				while(rd.Read())
				{
					// handle each found record
					System.Text.StringBuilder content = new System.Text.StringBuilder() ;
					content.Append(int.Parse(rd["DAT_LONG"].ToString()) + "\t") ;
					
					content.Append((string)rd["DAT_TEXT1"] + "\t") ;
					content.Append((string)rd["DAT_TEXT2"] + "\t") ;
					content.Append((string)rd["DAT_TEXT3"] + "\t") ;

					returnArray.Add(content.ToString()) ;
				}
				cmdSys.Dispose() ;
				return returnArray ;

			}
			finally
			{
				if(conSys != null) {conSys.Close() ;}
				if(cmdSys != null) {cmdSys.Dispose() ;}
			}
		}

		/// <summary>
		/// registers a connection to the database, in the network manager, against a specific computer. This same
		/// method is used to amend a sessions open count.
		/// </summary>
		/// <param name="computerName">The computer name</param>
		/// <param name="sessionsOpen">The sessions to add to the total already open on that computer - if a computer hasnt previously registered, call this with 1</param>
		/// <param name="sessionTimeout">The timeout (in minutes) that must occur before its heartbeat is expired and the computer is terminated (automatically) by the server</param>
		/// 
		public static void registerServerSessionConnection(string computerName, int sessionsOpen, int sessionTimeout)
		{
			System.Data.IDbConnection conSys = null ;
			System.Data.IDbCommand cmdSys = null ;
			try
			{
				bool insertRow = false ;
				string existingID = "" ;
				int res = 0;
				ReportDeskAccess.CheckAccess() ;
				// get the connection
				conSys = ReportDeskAccess.GetConnection() ;

				// get a command
				cmdSys = conSys.CreateCommand() ;
				// this is a text command
				cmdSys.CommandType = System.Data.CommandType.Text;
				cmdSys.CommandText = "SELECT * FROM " + ReportDeskAccess.REPORTDESK_TABLE_SYSTEM + " WHERE KEY_ID LIKE '" + SESSIONCOUNT_PREFIX + "%' AND DAT_TEXT1='" + computerName.Replace("'","''") + "'" ;
				System.Data.IDataReader rd = cmdSys.ExecuteReader() ;
				if(rd.Read())
				{
					insertRow = true ;
					existingID = (string)rd["KEY_ID"] ;
				}
				rd.Dispose() ;

				if(insertRow)
				{
					cmdSys = conSys.CreateCommand() ;
					cmdSys.CommandType = System.Data.CommandType.Text;
					switch(ReportDeskAccess.Hint)
					{
						case ReportDeskDBHints.Oracle:
							cmdSys.CommandText = ORACLE_CHANGE_DATE_FORMAT ;
							cmdSys.ExecuteNonQuery();
							cmdSys.CommandText = "UPDATE " + ReportDeskAccess.REPORTDESK_TABLE_SYSTEM + 
							" SET DAT_LONG=" + sessionsOpen + 
							",DAT_TEXT2='" + sessionTimeout + "', DAT_TEXT3=SYSDATE WHERE KEY_ID='" + existingID + "'" ;
							res = cmdSys.ExecuteNonQuery() ;
							cmdSys.CommandText = "commit";
							cmdSys.ExecuteNonQuery() ;
							break ;
						case ReportDeskDBHints.SQLServer:
							cmdSys.CommandText = "UPDATE " + ReportDeskAccess.REPORTDESK_TABLE_SYSTEM + 
								" SET DAT_LONG=" + sessionsOpen + 
								",DAT_TEXT2='" + sessionTimeout + 
								"', DAT_TEXT3=" + SQLSERVER_SERIAL_TIME + 
								" WHERE KEY_ID='" + existingID + "'" ;
							res = cmdSys.ExecuteNonQuery() ;
							break;
						case ReportDeskDBHints.MYSQL:
							cmdSys.CommandText = "UPDATE " + ReportDeskAccess.REPORTDESK_TABLE_SYSTEM + 
								" SET DAT_LONG=" + sessionsOpen + 
								",DAT_TEXT2='" + sessionTimeout + 
								"', DAT_TEXT3=" + MYSQL_SERIAL_TIME + 
								" WHERE KEY_ID='" + existingID + "'" ;
							res = cmdSys.ExecuteNonQuery() ;
							break;
					}

				}
				else
				{
					existingID = SESSIONCOUNT_PREFIX + ReportDeskCommon.UniqueID() ;
					cmdSys = conSys.CreateCommand() ;
					cmdSys.CommandType = System.Data.CommandType.Text;

					switch(ReportDeskAccess.Hint)
					{
						case ReportDeskDBHints.Oracle:
							cmdSys.CommandText = ORACLE_CHANGE_DATE_FORMAT ;
							cmdSys.ExecuteNonQuery();
							cmdSys.CommandText = "INSERT INTO " + ReportDeskAccess.REPORTDESK_TABLE_SYSTEM +
								" VALUES ('" + existingID + "'," + sessionsOpen + ",'" + computerName.Replace("'","''") + "','" + sessionTimeout + "',SYSDATE,'')";
							res = cmdSys.ExecuteNonQuery() ;
							cmdSys.CommandText = "commit";
							cmdSys.ExecuteNonQuery() ;
							break ;
						case ReportDeskDBHints.SQLServer:
							cmdSys.CommandText = "INSERT INTO " + ReportDeskAccess.REPORTDESK_TABLE_SYSTEM +
								" VALUES ('" + existingID + "'," + sessionsOpen + ",'" + computerName.Replace("'","''") + "','" + sessionTimeout + "'," + SQLSERVER_SERIAL_TIME + ",'')";
							res = cmdSys.ExecuteNonQuery() ;
							break;
						case ReportDeskDBHints.MYSQL:
							cmdSys.CommandText = "INSERT INTO " + ReportDeskAccess.REPORTDESK_TABLE_SYSTEM +
								" VALUES ('" + existingID + "'," + sessionsOpen + ",'" + computerName.Replace("'","''") + "','" + sessionTimeout + "'," + MYSQL_SERIAL_TIME + ",'')";
							res = cmdSys.ExecuteNonQuery() ;
							break;
					}
				}
				cmdSys.Dispose() ;
				if(res == 0)
				{
					if(insertRow)
					{
						throw new Exception(ReportDeskAccess.ResourceManager.GetString("Err_FailedServerInfoUpdate")) ;
					}
					throw new Exception(ReportDeskAccess.ResourceManager.GetString("Err_FailedServerInfoAdd")) ;
				}
			}

			finally
			{
				if(conSys != null) {conSys.Close() ;}
				if(cmdSys != null) {cmdSys.Dispose() ;}
			}
		}

		/// <summary>
		/// returns a count of all sessions open on all machines.  Prior to executing it is possible to call the
		/// purgeExpiredServers method
		/// </summary>
		public static int getTotalSessionsRunning()
		{
			return getTotalSessionsRunning(false) ;
		}

		/// <summary>
		/// returns a count of all sessions open on all machines.  Prior to executing it is possible to call the
		/// purgeExpiredServers method
		/// </summary>
		public static int getTotalSessionsRunning(bool autoPurge)
		{
			System.Data.IDbConnection conSys = null ;
			System.Data.IDbCommand cmdSys = null ;
			try
			{
				// we may wish to call the server to purge old sesssion records before
				// attempting to get the count
				if(autoPurge)
				{
					purgeExpiredServers() ;
				}
				// check access - reg rights
				ReportDeskAccess.CheckAccess() ;
				// get the connection
				conSys = ReportDeskAccess.GetConnection() ;

				// get a command
				cmdSys = conSys.CreateCommand() ;
				// this is a text command
				cmdSys.CommandType = System.Data.CommandType.Text;
				cmdSys.CommandText = "SELECT SUM(DAT_LONG) AS Res FROM " + ReportDeskAccess.REPORTDESK_TABLE_SYSTEM +
					" WHERE KEY_ID LIKE '" + SESSIONCOUNT_PREFIX + "%'" ;

				System.Data.IDataReader rd = cmdSys.ExecuteReader() ;
				if(!rd.Read())
				{
					return 0 ;
				}
				if(rd["Res"] == System.DBNull.Value)
				{
					// no results
					return 0 ;
				}
				// return the value
				return int.Parse(rd["Res"].ToString()) ;
			}
			finally
			{
				// cleanup
				if(cmdSys != null) {cmdSys.Dispose() ;}
				if(conSys != null) {conSys.Close() ;}
			}
		}

		/// <summary>
		/// returns the max serialized number of sessions which can be open at the same time
		/// </summary>
		/// <returns></returns>
		public static int getSerializedSessionCount()
		{
			System.Data.IDbConnection conSys = null ;
			System.Data.IDbCommand cmdSys = null ;
			try
			{
				int retVal = -1 ;
				ReportDeskAccess.CheckAccess() ;
				// get the connection
				conSys = ReportDeskAccess.GetConnection() ;

				// get a command
				cmdSys = conSys.CreateCommand() ;
				if(ReportDeskAccess.Hint==ReportDeskDBHints.Oracle)
					cmdSys.CommandText = "SELECT SUBSTR(DAT_TEXT1,18*5-4,5) as USER_COUNT from " + ReportDeskAccess.REPORTDESK_TABLE_SYSTEM + " where KEY_ID ='AGSXM-9999-011-003'";
				else
					cmdSys.CommandText = "SELECT substring(DAT_TEXT1,18*5-4,5) as USER_COUNT from " + ReportDeskAccess.REPORTDESK_TABLE_SYSTEM + " where KEY_ID ='AGSXM-9999-011-003'";

				cmdSys.CommandType = System.Data.CommandType.Text;
				System.Data.IDataReader rd = cmdSys.ExecuteReader() ;
				if(!rd.Read())
				{
					cmdSys.Dispose() ;
					throw new Exception(ReportDeskAccess.ResourceManager.GetString("Err_FailedSerialRead"));
				}
				retVal = int.Parse((string)rd["USER_COUNT"]) ;
				cmdSys.Dispose() ;
				return retVal ;
			}
			finally
			{
				if(cmdSys != null) {cmdSys.Dispose() ;}
				if(conSys != null) {conSys.Close() ;}
			}
		}



		#endregion

		#region User Methods ...
		/// <summary>
		/// Changes the users password to a new value.
		/// </summary>
		public static void changeUserPassword(ReportDeskUser user, string oldPassword, string newPassword)
		{
			System.Data.IDbConnection conSys = null ;
			System.Data.IDbCommand cmdSys = null ;
			try
			{
				ReportDeskAccess.CheckAccess() ;
				// if user not valid - fail
				if(!user.isValidUser)
				{
					throw new Exception(ReportDeskAccess.ResourceManager.GetString("InvalidUser")) ;
				}

				if(newPassword.Length < 4)
				{
					throw new Exception(ReportDeskAccess.ResourceManager.GetString("PasswordToSmall").Replace("%%1", "" + PASSWORD_MIN_LENGTH)) ;
				}

				conSys = ReportDeskAccess.GetConnection() ;
				cmdSys = conSys.CreateCommand() ;
				cmdSys.CommandType = System.Data.CommandType.Text;
				cmdSys.CommandText = "SELECT * FROM " + ReportDeskAccess.REPORTDESK_TABLE_SYSTEM + 
					" WHERE KEY_ID='AGUSR-DEF-" + user.UserName.Replace("'", "''") + "'" ;
				System.Data.IDataReader dtReader = cmdSys.ExecuteReader() ;
				if(!dtReader.Read())
				{
					throw new Exception(ReportDeskAccess.ResourceManager.GetString("Err_NoPwdInfo")) ;
				}
				// we have read the current user settings - we now check to make sure we can update the password
				string dat_udef = (string)dtReader["DAT_TEXT4"] ;
				// are we validating length
				bool perform_len_val = (dat_udef.IndexOf(PASSWORD_MANDATORY_TAG) == -1) ? false : true ;
				// are we validating complixity?
				bool perform_complex_val = (dat_udef.IndexOf(PASSWORD_COMPLEX_TAG) == -1) ? false : true ;
				// are we rolling passwords automatically?
				int autoRollDays = 0 ;
				if(dat_udef.IndexOf(PASSWORD_EXPIRY_DAYS_TAG) != -1)
				{
					int startPos = dat_udef.IndexOf(PASSWORD_EXPIRY_DAYS_TAG) + PASSWORD_EXPIRY_DAYS_TAG.Length ;
					autoRollDays = int.Parse(dat_udef.Substring(startPos, dat_udef.IndexOf("}", startPos) - startPos)) ;
				}
				// get min length
				int minLen = -1 ;
				if(dat_udef.IndexOf(PASSWORD_MIN_LENGTH_TAG)!=-1)
				{
					int startPos = dat_udef.IndexOf(PASSWORD_MIN_LENGTH_TAG) + PASSWORD_MIN_LENGTH_TAG.Length ;
					minLen = int.Parse(dat_udef.Substring(startPos, dat_udef.IndexOf("}", startPos) - startPos)) ;
				}
				int actualLen = minLen ;
				if(actualLen<4) { actualLen = 4 ; }
				if(perform_len_val && (newPassword.Length < actualLen))
				{
					throw new Exception(ReportDeskAccess.ResourceManager.GetString("PasswordToSmall").Replace("%%1", "" + actualLen)) ;
				}
				if(perform_complex_val && !isComplexEnough(newPassword) )
				{
					// handle a none-complex enough password
					throw new Exception(ReportDeskAccess.ResourceManager.GetString("PasswordNotComplex")) ;
				}
				// compare to the passwords
				if(oldPassword == newPassword)
				{
					throw new Exception(ReportDeskAccess.ResourceManager.GetString("PasswordNotDifferent")) ;
				}
				if((string)dtReader["DAT_TEXT2"] != ReportDeskCommon.EncryptPWD(oldPassword, ReportDeskQueries.SEED_PWD))
				{
					throw new Exception(ReportDeskAccess.ResourceManager.GetString("CurrentPasswordInvalid")) ;
				}
				dtReader.Close() ;
				cmdSys.CommandText = "UPDATE " + ReportDeskAccess.REPORTDESK_TABLE_SYSTEM + 
					" SET DAT_TEXT2='" + 
					ReportDeskCommon.EncryptPWD(newPassword, ReportDeskQueries.SEED_PWD).Replace("'", "''") +
					"' WHERE KEY_ID='AGUSR-DEF-" + user.UserName.Replace("'", "''") + "'" ;
				int res = cmdSys.ExecuteNonQuery() ;
				if(res != 1)
				{
					throw new Exception(ReportDeskAccess.ResourceManager.GetString("Err_FailedToUpdatePWD")) ;
				}
				
				// update the flags with new value
				dat_udef = "" ;
				dat_udef += (perform_len_val) ? PASSWORD_MANDATORY_TAG : "" ;

				dat_udef += (perform_complex_val) ? PASSWORD_COMPLEX_TAG : "" ;

				if(minLen > 0) { dat_udef+= PASSWORD_MIN_LENGTH_TAG + ((minLen<10) ? "0" : "") + minLen + "}" ;} 

				if(autoRollDays > 0) { dat_udef += PASSWORD_EXPIRY_DAYS_TAG + autoRollDays + "}" ; }

				// add in the crc (so we can tell if the record is changed outside the application)
				dat_udef+= PASSWORD_CRC_TAG + buildUserDetailsCRC(user.UserName, newPassword, user.Profile) + "}" ;

				cmdSys = conSys.CreateCommand() ;
				cmdSys.CommandText = "UPDATE " + ReportDeskAccess.REPORTDESK_TABLE_SYSTEM + 
					" SET DAT_TEXT4='" + 
					dat_udef +
					"' WHERE KEY_ID='AGUSR-DEF-" + user.UserName.Replace("'", "''") + "'" ;

				res = cmdSys.ExecuteNonQuery() ;
				if(res != 1)
				{
					throw new Exception(ReportDeskAccess.ResourceManager.GetString("Err_FailedUpdatePWDFlags")) ;
				}
			}
			finally
			{
				if(cmdSys != null) {cmdSys.Dispose() ;}
				if(conSys != null) {conSys.Close() ;}
			}
		}

		private static string buildUserDetailsCRC(string userName, string password, string profileCode)
		{
			return convertToHex(userName + "." + password) +
				convertToHex(profileCode + "/" + password) +
				convertToHex((password.Length==0) ? userName : password) ;
		}

		private static string convertToHex(string buffer)
		{
			string data = "" ;
			string result = "" ;
			long hashCode = 0 ;

			data = buffer.Trim() ;

			byte[] ascii = System.Text.Encoding.ASCII.GetBytes(data);
	
			for (int i = 0; i < ascii.Length; i++) 
			{
				// Adjust value to ensure that any number lays at the end
				// of the string for hexadecimal conversion.
				switch(data.Substring(i, 1))
				{
					case "0": hashCode ^= 10 ; break ;
					case "1": hashCode ^= 131 ; break ;
					case "2": hashCode ^= 26 ; break ;
					case "3": hashCode ^= 143 ; break ;
					case "5": hashCode ^= 205 ; break ;
					case "7": hashCode ^= 227 ; break ;
					case "9": hashCode ^= 249 ; break ;
					default:
						if(ascii[i] <= 126)
						{
							hashCode ^= ascii[i]; 
						}
						break ;
				}
			} // for
			if(hashCode > 255)
			{
				return "**" ;
			}
			result = "00" + string.Format("{0:x2}",hashCode) ;
			result = result.Substring(2).Replace("0","*");
			return result.ToUpper() ;
		}

		private static bool isComplexEnough(string pwd)
		{
			int score = 0 ;

			System.Text.RegularExpressions.Regex r = new System.Text.RegularExpressions.Regex("[a-z]") ;
			if(r.Matches(pwd).Count > 0) { score++ ; }

			r = new System.Text.RegularExpressions.Regex("[A-Z]") ;
			if(r.Matches(pwd).Count > 0) { score++ ; }

			r = new System.Text.RegularExpressions.Regex(@"\d") ;
			if(r.Matches(pwd).Count > 0) { score++ ; }

			r = new System.Text.RegularExpressions.Regex(@"\W") ;
			if(r.Matches(pwd).Count > 0) { score++ ; }

			r = new System.Text.RegularExpressions.Regex(@"[\p{L}-[\p{Lu}\p{Ll}]]") ;
			if(r.Matches(pwd).Count > 0) { score++ ; }

			return score >=3 ;
		}
		#endregion User Methods

		#region Security ..
		/// <summary>
		/// Returns the binaryMask which represents the specified security view - as defined in the database.  See remarks for more information
		/// </summary>
		/// <param name="securityView">The name of the security view as defined in the database (e.g. Supervisor)</param>
		/// <returns>An array of integers where each bit represents the security object</returns>
		/// <remarks>A binary mask is an array of 9(288 bits) 32 bit integers arranged in the format :
		/// 
		///  0,    0,    0,    0,    0,    0,    0,    0,    0
		/// 
		/// Each bit position starting from zero represents the index of the secmaskarray values defined in the database - see notes concerning
		/// the binaryMask being returned</remarks>
		public static int[] getSecurityViewMask(string securityView)
		{
			int[] retVal = new int[SECVIEW_SEGMENT_COUNT] ;
			System.Data.IDbConnection conSys = ReportDeskAccess.GetConnection() ;
			System.Data.IDbCommand cmdSys = null ;

			try
			{
				ReportDeskAccess.CheckAccess() ;
				// get a command
				cmdSys = conSys.CreateCommand() ;
				// this is a text command
				cmdSys.CommandType = System.Data.CommandType.Text;
				cmdSys.CommandText = "SELECT KEY_ID FROM " + ReportDeskAccess.REPORTDESK_TABLE_SYSTEM ;
				cmdSys.CommandText += " WHERE KEY_ID LIKE ('" + SECVIEW_REG_BIT_KEY_PREFIX_TAG + "%') AND DAT_TEXT1='" + securityView.Replace("'", "''") + "'" ;
				// get the reader
				System.Data.IDataReader dtReader = cmdSys.ExecuteReader(CommandBehavior.SingleRow) ;
				if(!dtReader.Read())
				{
					cmdSys.Dispose() ;
					// unable to find profile - fail
					throw new Exception(ReportDeskAccess.ResourceManager.GetString("Err_CannotFindProfile").Replace("%%1", securityView)) ;
				}
				// get the object_bit_id
				string object_bit_id = ((string)dtReader["KEY_ID"]).Trim() ;
				// get the bit position
				int bit_id = int.Parse(object_bit_id.Substring(SECVIEW_REG_BIT_KEY_PREFIX_TAG.Length,4)) ;
				int seg_id = 0 ;
				int seg_bit_id = 0 ;
				// calculate the bit position - note the division must be done as follows (rounded down) to ensure proper results
				seg_id = (int)Math.Floor((double)((bit_id - 1) / SECVIEW_SEGMENT_BITS + 1)) ;
				// and
				seg_bit_id = (bit_id - ((seg_id - 1) * SECVIEW_SEGMENT_BITS)) ;
				if(seg_bit_id == 1)
				{
					retVal[seg_id-1] = retVal[seg_id-1] | 0x1 ;
				}
				else if((seg_bit_id <= SECVIEW_SEGMENT_BITS) && (seg_bit_id >=1))
				{
					retVal[seg_id-1] = retVal[seg_id-1] | (1 << (seg_bit_id-1));
				}
				cmdSys.Dispose() ;
				return retVal ;
			}
			finally
			{
				if(cmdSys!=null) {cmdSys.Dispose();}
				conSys.Close() ;
			}
		}



		/// <summary>
		/// based upon the user/profile name parsed in, the method returns an array of integers, which each bit position represents the 
		/// bit (element) the profile/user has.  This method is private since the only time we need an array
		/// </summary>
		private static int[] secMaskGet(string userName, string profile, ref bool isAdmin)
		{
			int[] retVal = new int[SECVIEW_SEGMENT_COUNT] ;
			System.Data.IDbConnection conSys = ReportDeskAccess.GetConnection() ;
			System.Data.IDbCommand cmdSys = null ;

			try
			{
				
				cmdSys = conSys.CreateCommand() ;
				// this is a text command
				cmdSys.CommandType = System.Data.CommandType.Text;
				cmdSys.CommandText = "SELECT * FROM " + ReportDeskAccess.REPORTDESK_TABLE_SYSTEM ;
				cmdSys.CommandText += " WHERE KEY_ID LIKE ('" + SECVIEW_REG_BIT_KEY_PREFIX_TAG + "%')" ; 
				// get the reader
				System.Data.IDataReader dtReader = cmdSys.ExecuteReader() ;
				// string buffer used to rebuild one-line buffer which contains user/profiles
				System.Text.StringBuilder buffer = new System.Text.StringBuilder();
				// contains current mask being inspected
				int segmentMask = 0 ;
				// temp res
				string res = "" ;
				// the object bit id - from the KEY_ID
				string object_bit_id = "";
				// the bit id
				int bitId = 0 ;
				// whether we have isAdmin - since we are checking each record we can set this flag once (at the end of the
				// first match we find)
				bool hasSetAdmin = false ;
				// number of records we iterated
				int rec_count = 0 ;
				// init admin flag
				isAdmin = false ;
				while(dtReader.Read())
				{
					// get the security mask from the first field
					segmentMask = int.Parse(dtReader["DAT_LONG"].ToString()) ;
					// is this a record with segment details?
					if(segmentMask > 0)
					{
						// whwn we hit BIT records, we must reset the buffer so its ready to read a new segment
						// on the first segment, this has no effect since the buffer is already empty
						buffer = new System.Text.StringBuilder() ;
						// get key_id
						object_bit_id = ((string)dtReader["KEY_ID"]).Trim() ;
						// get the bit id from the KEY_ID
						object_bit_id.Substring(SECVIEW_REG_BIT_KEY_PREFIX_TAG.Length,4) ;
						bitId = int.Parse(object_bit_id.Substring(SECVIEW_REG_BIT_KEY_PREFIX_TAG.Length,4)) ;
						// read the query part id
						((string)dtReader["DAT_TEXT1"]).Trim() ;
					}
						// otherwise is this a buffer?
					else if(segmentMask == 0)
					{
						// get the buffer segment - always trim otherwise it screws up
						res = ((string)dtReader["DAT_TEXT1"]).Trim() ;
						// remove the terminator (and potentially any spaces) from the buffer segment and add it to our collected value
						buffer.Append(res.Substring(0, res.Length-2)) ;
					}
						// otherwise the buffer is complete - check it for the user/profile
					else
					{
						// split buffer into parts
						string[] parts = buffer.ToString().Split(SECVIEW_REG_BUFFER_SEP.ToCharArray()) ;
						bool foundUserProfile = false ;
						for(int j=0; j<parts.Length; j++)
						{
							// is this the profile code?
							if(parts[j].StartsWith(SECVIEW_REG_PROFILE_CODE_TAG))
							{
								// is it the one we are looking for?
								if(!parts[j].ToLower().Equals(SECVIEW_REG_PROFILE_CODE_TAG.ToLower() + profile.ToLower()))
								{ continue ;}
								foundUserProfile = true ;
								// found it
								break ;
							}
							else if(parts[j].StartsWith(SECVIEW_REG_USER_CODE_TAG))
							{
								if(parts[j].ToLower().Equals(SECVIEW_REG_USER_CODE_TAG.ToLower() + userName.ToLower()))
								{
									foundUserProfile = true ;
									break ;
								}
							}
						}
						if(foundUserProfile)
						{
							// calculate the bit position - note the division must be done as follows (rounded down) to ensure proper results
							int seg_id = 0 ;
							int seg_bit_id = 0 ;

							seg_id = (int)Math.Floor((double)((bitId -1)/ SECVIEW_SEGMENT_BITS + 1)) ;
							
							// and
							seg_bit_id = (bitId - ((seg_id - 1) * SECVIEW_SEGMENT_BITS)) ;
							if(seg_bit_id==1)
							{
								// the first bit of a segment is set directly
							retVal[seg_id-1] = retVal[seg_id-1] | 0x1 ;
							}
							else if((seg_bit_id <= SECVIEW_SEGMENT_BITS) && (seg_bit_id >=1))
							{
							retVal[seg_id-1] = retVal[seg_id-1] | (1 << (seg_bit_id-1));
							}
									
							// if we havent picked admin up yet
							if(!hasSetAdmin)
							{
								// set the admin flag
								isAdmin = (bitId==1) ;
								// we wont need to come back in here again
								hasSetAdmin = isAdmin ;
							}
						}

					}
					rec_count++ ;
				}
				cmdSys.Dispose() ;
				return retVal ;
			}
			catch(Exception ex)
			{
				throw ex ;
			}
			finally
			{
				if(cmdSys!=null) {cmdSys.Dispose();}
				if(conSys != null) { conSys.Close() ; }
			}
		}
		#endregion Security

		#region Public Utility
		/// <summary>
		/// attempts to open a connection, an exception is thrown if it fails,
		/// otherwise all is well
		/// </summary>
		public static void TestConnection()
		{
			System.Data.IDbConnection conSys = ReportDeskAccess.GetConnection() ;
			conSys.Close() ;
		}
		/// <summary>
		/// returns a boolean to check whether Vision (Version 6.4 upwards) is installed in conjunction with Report Desk
		/// </summary>
		/// <returns>true if Vision is installed, false if Vision is not installed</returns>
		public static bool IsVisionInstalled()
		{
			System.Data.IDbConnection conSys = null ;
			System.Data.IDbCommand cmdSys = null ;
			try
			{
				// get a connection
				ReportDeskAccess.CheckAccess() ;
				conSys = ReportDeskAccess.GetConnection() ;
				cmdSys = conSys.CreateCommand() ;
				// this is a text command
				cmdSys.CommandType = System.Data.CommandType.Text;
				// Vision V6.4 Table
				cmdSys.CommandText = "SELECT * FROM " + ReportDeskAccess.REPORTDESK_TABLE_HTREE + " WHERE 1=2";
				cmdSys.ExecuteNonQuery();
				cmdSys.Dispose();
				return true;
			}
			// any error? - handle it
			catch(Exception)
			{
				return false;
			}
			finally
			{
				// cleanup
				if(cmdSys != null) 
				{
					cmdSys.Dispose() ;
				}
				if(conSys != null) 
				{
					conSys.Close() ;
				}
			}
		}
		#endregion Public Utility
	}
}
