using System;
using System.Configuration;
using System.Data;
using System.Data.Common;
using System.Data.OleDb;
using System.Data.OracleClient;
using System.Data.SqlClient;
using System.Resources;
using Agora.ReportDesk.Common;
using MySqlConnector;

namespace Agora.ReportDesk.Data
{
	/// <summary>
	/// The Report Desk's way into its database: connections, adapters, new IDs, table names, the
	/// licence check that guards every call, and the messages of the data layer.
	/// The connection comes from the settings ReportDeskConnectionString and ReportDeskDBHint
	/// (appSettings), or is set through ConnectionString and Hint.
	/// </summary>
	public sealed class ReportDeskAccess
	{
		public const string REPORTDESK_TABLE_SYSTEM = "lasAG_SYSTEM";
		public const string REPORTDESK_TABLE_HTREE = "lasAG_HTREE";
		public const string REPORTDESK_TABLE_HTREEATTR = "lasAG_HTREEATTR";
		public const string REPORTDESK_TABLE_HTREEATTRVALUE = "lasAG_HTREEATTRVALUE";
		public const string REPORTDESK_TABLE_HTREESEC = "lasAG_HTREESEC";
		public const string REPORTDESK_TABLE_BLOB = "lasAG_BLOB";

		private static readonly ResourceManager _resourceManager = new ResourceManager("Agora.ReportDesk.Data.ReportDeskAccess", typeof(ReportDeskAccess).Assembly);
		private static string _connectionString = ConfigurationManager.AppSettings["ReportDeskConnectionString"] ?? "";
		private static ReportDeskDBHints _hint = ParseHint(ConfigurationManager.AppSettings["ReportDeskDBHint"]);

		[ThreadStatic]
		private static bool _checkingAccess;

		private ReportDeskAccess()
		{
		}

		private static ReportDeskDBHints ParseHint(string value)
		{
			if (value == null || value.Length == 0)
				return ReportDeskDBHints.Unknown;
			return (ReportDeskDBHints)Enum.Parse(typeof(ReportDeskDBHints), value, true);
		}

		public static ResourceManager ResourceManager
		{
			get { return _resourceManager; }
		}

		public static string ConnectionString
		{
			get { return _connectionString; }
			set { _connectionString = value; }
		}

		public static ReportDeskDBHints Hint
		{
			get { return _hint; }
			set { _hint = value; }
		}

		private static DbProviderFactory Factory
		{
			get
			{
				switch (_hint)
				{
					case ReportDeskDBHints.SQLServer:
						return SqlClientFactory.Instance;
					case ReportDeskDBHints.Oracle:
						return OracleClientFactory.Instance;
					case ReportDeskDBHints.MYSQL:
						return MySqlConnectorFactory.Instance;
					default:
						return OleDbFactory.Instance;
				}
			}
		}

		/// <summary>
		/// Returns an open connection to the Report Desk database.
		/// </summary>
		public static IDbConnection GetConnection()
		{
			if (_connectionString.Length == 0)
				throw new Exception("No Report Desk Connection Configured");
			DbConnection conn = Factory.CreateConnection();
			conn.ConnectionString = _connectionString;
			conn.Open();
			return conn;
		}

		/// <summary>
		/// Returns an adapter over all rows of a table, with the commands to write changes back.
		/// </summary>
		public static IDbDataAdapter GetAdapter(string table, IDbConnection conn)
		{
			return GetAdapter(table, "", conn);
		}

		/// <summary>
		/// Returns an adapter over the rows of a table where sqlWhere applies, with the commands to write changes back.
		/// </summary>
		public static IDbDataAdapter GetAdapter(string table, string sqlWhere, IDbConnection conn)
		{
			DbDataAdapter adap = Factory.CreateDataAdapter();
			IDbCommand select = conn.CreateCommand();
			select.CommandType = CommandType.Text;
			select.CommandText = "SELECT * FROM " + table + (sqlWhere.Length > 0 ? " WHERE " + sqlWhere : "");
			adap.SelectCommand = (DbCommand)select;

			DbCommandBuilder builder = Factory.CreateCommandBuilder();
			builder.DataAdapter = adap;
			adap.InsertCommand = builder.GetInsertCommand();
			adap.UpdateCommand = builder.GetUpdateCommand();
			adap.DeleteCommand = builder.GetDeleteCommand();
			return adap;
		}

		/// <summary>
		/// Releases the commands of an adapter made by GetAdapter.
		/// </summary>
		public static void CleanUpCommand(IDbDataAdapter adap)
		{
			if (adap == null) return;
			if (adap.SelectCommand != null) adap.SelectCommand.Dispose();
			if (adap.InsertCommand != null) adap.InsertCommand.Dispose();
			if (adap.UpdateCommand != null) adap.UpdateCommand.Dispose();
			if (adap.DeleteCommand != null) adap.DeleteCommand.Dispose();
			if (adap is IDisposable) ((IDisposable)adap).Dispose();
		}

		public static string GetReportDeskTableHTreeSeq()
		{
			return REPORTDESK_TABLE_HTREE + "_SEQ";
		}

		public static string GetReportDeskTableBlobSeq()
		{
			return REPORTDESK_TABLE_BLOB + "_SEQ";
		}

		public static string GetReportDeskTableTreeAttributeSeq()
		{
			return REPORTDESK_TABLE_HTREEATTR + "_SEQ";
		}

		/// <summary>
		/// Returns the ID for a row about to be inserted where the database hands IDs out from a
		/// sequence (Oracle), else -1: the database then sets it on insert (see GetPostUpdateID).
		/// </summary>
		public static int GetPreUpdateID(string sequence, IDbConnection conn)
		{
			if (_hint != ReportDeskDBHints.Oracle)
				return -1;
			return ReadID("SELECT " + sequence + ".NEXTVAL FROM DUAL", conn);
		}

		/// <summary>
		/// Returns the ID that the last insert on this connection was given.
		/// </summary>
		public static int GetPostUpdateID(string name, IDbConnection conn)
		{
			switch (_hint)
			{
				case ReportDeskDBHints.Oracle:
					return ReadID("SELECT " + name + ".CURRVAL FROM DUAL", conn);
				case ReportDeskDBHints.MYSQL:
					return ReadID("SELECT LAST_INSERT_ID()", conn);
				default:
					return ReadID("SELECT @@IDENTITY", conn);
			}
		}

		private static int ReadID(string sql, IDbConnection conn)
		{
			IDbCommand comm = conn.CreateCommand();
			try
			{
				comm.CommandType = CommandType.Text;
				comm.CommandText = sql;
				return Convert.ToInt32(comm.ExecuteScalar());
			}
			finally
			{
				comm.Dispose();
			}
		}

		/// <summary>
		/// Throws unless the database holds a licence that has not expired, or, where no licence
		/// has been entered, a demo period that has not ended.
		/// </summary>
		public static void CheckAccess()
		{
			// the checks below call back into the data layer, which checks again: once is enough
			if (_checkingAccess)
				return;
			_checkingAccess = true;
			try
			{
				if (ReportDeskSystem.isInDemoMode())
				{
					DateTime startDate, endDate, serverTime;
					ReportDeskSystem.getDemoExpiryInformation(out startDate, out endDate, out serverTime);
					if (serverTime > endDate)
						throw new Exception(_resourceManager.GetString("Err_DemoExpired"));
				}
				else
				{
					string licensee, serialKey;
					DateTime expiryDate;
					ReportDeskSystem.getExpiryDate(out licensee, out expiryDate, out serialKey);
					if (expiryDate < ReportDeskSystem.getServerTime())
						throw new Exception(_resourceManager.GetString("Err_LicenceExpired"));
				}
			}
			finally
			{
				_checkingAccess = false;
			}
		}
	}
}
