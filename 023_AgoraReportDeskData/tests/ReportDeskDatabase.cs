/*
 * Rebuilds a throwaway MariaDB database for the data tests, points ReportDeskAccess at it, and
 * gives the tests small helpers for running SQL against it. Create must run first. It drops and
 * recreates agora_reportdesk_test over a connection with no database selected. It then runs each
 * statement of Database/ReportDesk.sql found beside the test assembly and seeds lasAG_SYSTEM with
 * a licence, two users and two security views. Only after that does it set
 * ReportDeskAccess.ConnectionString and Hint. Open, Execute, Count and the public SetLicenceExpiry
 * and AddUser each open a fresh connection from that static string, so calling them before Create
 * uses whatever string was there before.
 */
using System;
using System.IO;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using MySqlConnector;

namespace Agora.ReportDesk.Data.Tests
{
	/// <summary>
	/// Makes the test database agora_reportdesk_test on the local MariaDB from the part's schema,
	/// with a licence that has not expired and two users (admin, tester) with their security views.
	/// </summary>
	internal static class ReportDeskDatabase
	{
		/// <summary>
		/// Names no database, so the DROP and CREATE can run before the database exists; Create
		/// appends Database= to it afterwards.
		/// </summary>
		private const string Server = "Server=127.0.0.1;Port=3306;User ID=agora;Password=agora;";
		private const string Database = "agora_reportdesk_test";

		public static void Create()
		{
			using (MySqlConnection conn = new MySqlConnection(Server))
			{
				conn.Open();
				// Dropping first means each Create starts from an empty database, so rows from an
				// earlier run cannot reach the next.
				Execute(conn, "DROP DATABASE IF EXISTS " + Database);
				Execute(conn, "CREATE DATABASE " + Database);
				// USE selects the new database on this same connection, so the seed inserts below,
				// which name lasAG_SYSTEM without a database, go into it.
				Execute(conn, "USE " + Database);
				string schema = File.ReadAllText(Path.Combine(Path.GetDirectoryName(typeof(ReportDeskDatabase).Assembly.Location), "Database", "ReportDesk.sql"));
				// Splitting on every ';' means a semicolon inside a string literal in the script
				// would cut that statement in two.
				foreach (string statement in schema.Split(';'))
				{
					// Whitespace-only pieces, such as the text after the last ';', are skipped
					// here, and pieces holding only "--" lines are skipped by IsComment.
					if (statement.Replace("\n", "").Trim().Length > 0 && !IsComment(statement))
						Execute(conn, statement);
				}
				// An expiry one year from today, written as yyyy-MM-dd, keeps the licence valid
				// whenever the tests run.
				SetLicenceExpiry(conn, DateTime.Today.AddYears(1));
				// admin gets an empty profile and tester the profile Editors; the Editors view
				// below reaches tester through that profile, while the Administrators view names
				// admin directly.
				AddUser(conn, "admin", "adminpw", "");
				AddUser(conn, "tester", "secret", "Editors");
				AddView(conn, 1, "Administrators", "U]admin");
				AddView(conn, 2, "Editors", "P]Editors");
			}
			// Set only after every seed step succeeded; if any step throws, ConnectionString keeps
			// its previous value.
			ReportDeskAccess.ConnectionString = Server + "Database=" + Database + ";";
			ReportDeskAccess.Hint = ReportDeskDBHints.MYSQL;
		}

		/// <summary>
		/// True when every line is blank or starts with "--" after trimming. For example, "--
		/// users\n\n" is a comment, but "-- users\nCREATE TABLE t(...)" is not, because one code
		/// line is enough for it to be run.
		/// </summary>
		private static bool IsComment(string statement)
		{
			foreach (string line in statement.Split('\n'))
				if (line.Trim().Length > 0 && !line.Trim().StartsWith("--"))
					return false;
			return true;
		}

		public static void SetLicenceExpiry(DateTime expiry)
		{
			using (MySqlConnection conn = Open())
				SetLicenceExpiry(conn, expiry);
		}

		/// <summary>
		/// Deleting the row before inserting lets repeated calls replace the expiry instead of
		/// adding a second row with the same KEY_ID.
		/// </summary>
		private static void SetLicenceExpiry(MySqlConnection conn, DateTime expiry)
		{
			Execute(conn, "DELETE FROM lasAG_SYSTEM WHERE KEY_ID='AGSXM-9999-011-001'");
			Execute(conn, "INSERT INTO lasAG_SYSTEM (KEY_ID, DAT_TEXT1, DAT_TEXT2, DAT_TEXT3) VALUES ('AGSXM-9999-011-001', 'Test Licensee', @expiry, 'TEST-SERIAL')",
				new MySqlParameter("@expiry", expiry.ToString("yyyy-MM-dd")));
		}

		// a user row: coded password, profile and password rules (DAT_TEXT4)
		public static void AddUser(string user, string password, string profile, string rules)
		{
			using (MySqlConnection conn = Open())
				AddUser(conn, user, password, profile, rules);
		}

		/// <summary>
		/// KEY_ID is AGUSR-DEF- plus the name, for example AGUSR-DEF-tester. The password is stored
		/// in the form ReportDeskCommon.EncryptPWD gives with ReportDeskQueries.SEED_PWD.
		/// </summary>
		private static void AddUser(MySqlConnection conn, string user, string password, string profile, string rules = "")
		{
			Execute(conn, "INSERT INTO lasAG_SYSTEM (KEY_ID, DAT_TEXT2, DAT_TEXT3, DAT_TEXT4) VALUES (@key, @pwd, @profile, @rules)",
				new MySqlParameter("@key", "AGUSR-DEF-" + user),
				new MySqlParameter("@pwd", ReportDeskCommon.EncryptPWD(password, ReportDeskQueries.SEED_PWD)),
				new MySqlParameter("@profile", profile),
				new MySqlParameter("@rules", rules));
		}

		// a security view: its bit, then its members ("U]user", "P]profile") ended by two characters, then its end row
		private static void AddView(MySqlConnection conn, int bit, string name, string members)
		{
			// For bit 2 the key is AGSECV-1-0002, the members row is AGSECV-1-0002-01 holding
			// "P]Editors~~", and the end row is AGSECV-1-0002-99 with DAT_LONG -1; a bit above
			// 9999 gives five digits.
			string key = "AGSECV-1-" + bit.ToString("0000");
			Execute(conn, "INSERT INTO lasAG_SYSTEM (KEY_ID, DAT_LONG, DAT_TEXT1) VALUES (@key, 1, @name)", new MySqlParameter("@key", key), new MySqlParameter("@name", name));
			Execute(conn, "INSERT INTO lasAG_SYSTEM (KEY_ID, DAT_LONG, DAT_TEXT1) VALUES (@key, 0, @members)", new MySqlParameter("@key", key + "-01"), new MySqlParameter("@members", members + "~~"));
			Execute(conn, "INSERT INTO lasAG_SYSTEM (KEY_ID, DAT_LONG) VALUES (@key, -1)", new MySqlParameter("@key", key + "-99"));
		}

		/// <summary>
		/// The caller owns the open connection it returns and must dispose it; every helper here
		/// wraps it in using.
		/// </summary>
		public static MySqlConnection Open()
		{
			MySqlConnection conn = new MySqlConnection(ReportDeskAccess.ConnectionString);
			conn.Open();
			return conn;
		}

		public static void Execute(string sql, params MySqlParameter[] parameters)
		{
			using (MySqlConnection conn = Open())
				Execute(conn, sql, parameters);
		}

		/// <summary>
		/// ExecuteScalar gives the first column of the first row. No rows gives null, which
		/// Convert.ToInt64 turns into 0, while a SQL NULL value makes it throw
		/// InvalidCastException.
		/// </summary>
		public static long Count(string sql, params MySqlParameter[] parameters)
		{
			using (MySqlConnection conn = Open())
			using (MySqlCommand cmd = new MySqlCommand(sql, conn))
			{
				cmd.Parameters.AddRange(parameters);
				return Convert.ToInt64(cmd.ExecuteScalar());
			}
		}

		/// <summary>
		/// Runs on the caller's connection, so the steps in Create all work in the database
		/// selected by USE.
		/// </summary>
		private static void Execute(MySqlConnection conn, string sql, params MySqlParameter[] parameters)
		{
			using (MySqlCommand cmd = new MySqlCommand(sql, conn))
			{
				cmd.Parameters.AddRange(parameters);
				cmd.ExecuteNonQuery();
			}
		}
	}
}
