using System;
using System.IO;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents;
using MySqlConnector;

namespace Agora.ReportDesk.Documents.Tests
{
	/// <summary>
	/// A Report Desk repository of a handler's tests' own on the local MariaDB (023's schema, a
	/// licence in force and the user admin), and the handlers registered from the Documents.xml
	/// that ships with the program (copied beside the handler assemblies in the tests' folder).
	/// Shared by the tests of the document handler parts.
	/// </summary>
	public static class ReportDeskRepository
	{
		private const string Server = "Server=127.0.0.1;Port=3306;User ID=agora;Password=agora;";

		public static string Folder
		{
			get { return Path.GetDirectoryName(typeof(ReportDeskRepository).Assembly.Location); }
		}

		/// <summary>Makes the database, loads Documents.xml and gives the signed-in admin.</summary>
		public static ReportDeskUser Create(string database)
		{
			using (MySqlConnection conn = new MySqlConnection(Server))
			{
				conn.Open();
				Execute(conn, "DROP DATABASE IF EXISTS " + database);
				Execute(conn, "CREATE DATABASE " + database);
				Execute(conn, "USE " + database);
				string schema = File.ReadAllText(Path.Combine(Folder, "Database", "ReportDesk.sql"));
				foreach (string statement in schema.Split(';'))
				{
					bool comment = true;
					foreach (string line in statement.Split('\n'))
						if (line.Trim().Length > 0 && !line.Trim().StartsWith("--"))
							comment = false;
					if (!comment)
						Execute(conn, statement);
				}
				Execute(conn, "INSERT INTO lasAG_SYSTEM (KEY_ID, DAT_TEXT1, DAT_TEXT2, DAT_TEXT3) VALUES ('AGSXM-9999-011-001', 'Test Licensee', @expiry, 'TEST-SERIAL')",
					new MySqlParameter("@expiry", DateTime.Today.AddYears(1).ToString("yyyy-MM-dd")));
				Execute(conn, "INSERT INTO lasAG_SYSTEM (KEY_ID, DAT_TEXT2, DAT_TEXT3, DAT_TEXT4) VALUES ('AGUSR-DEF-admin', @pwd, '', '')",
					new MySqlParameter("@pwd", ReportDeskCommon.EncryptPWD("adminpw", ReportDeskQueries.SEED_PWD)));
				Execute(conn, "INSERT INTO lasAG_SYSTEM (KEY_ID, DAT_LONG, DAT_TEXT1) VALUES ('AGSECV-1-0001', 1, 'Administrators')");
				Execute(conn, "INSERT INTO lasAG_SYSTEM (KEY_ID, DAT_LONG, DAT_TEXT1) VALUES ('AGSECV-1-0001-01', 0, 'U]admin~~')");
				Execute(conn, "INSERT INTO lasAG_SYSTEM (KEY_ID, DAT_LONG) VALUES ('AGSECV-1-0001-99', -1)");
			}
			ReportDeskAccess.ConnectionString = Server + "Database=" + database + ";";
			ReportDeskAccess.Hint = ReportDeskDBHints.MYSQL;
			// the handlers write their temporary files under %TEMP%
			Environment.SetEnvironmentVariable("TEMP", Path.GetTempPath().TrimEnd('/'));
			ReportDeskDocuments.loadDocuments(Folder);
			return new ReportDeskUser("admin", "adminpw");
		}

		/// <summary>Writes a file of the handler's kind into a folder of its own, for the handler to add.</summary>
		public static string WriteFile(string name, byte[] contents)
		{
			string dir = Path.Combine(Path.GetTempPath(), "rd-file-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(dir);
			string path = Path.Combine(dir, name);
			File.WriteAllBytes(path, contents);
			return path;
		}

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
