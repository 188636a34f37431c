using System;
using System.IO;
using MySqlConnector;
using NUnit.Framework;

namespace AlnoLix.Tree.Tests
{
	/// <summary>
	/// Creates the test repository database agora_alnolixtree_test on the local MariaDB
	/// (127.0.0.1:3306, account agora/agora) from the schema shipped with the tree.
	/// </summary>
	[SetUpFixture]
	public class TreeDatabase
	{
		internal const string Name = "agora_alnolixtree_test";
		private const string Server = "Server=127.0.0.1;Port=3306;User ID=agora;Password=agora;";

		internal static string ConnectionString
		{
			get { return Server + "Database=" + Name + ";"; }
		}

		[OneTimeSetUp]
		public void CreateDatabase()
		{
			using (MySqlConnection c = new MySqlConnection(Server))
			{
				c.Open();
				new MySqlCommand("DROP DATABASE IF EXISTS " + Name + "; CREATE DATABASE " + Name, c).ExecuteNonQuery();
			}
			string schema = File.ReadAllText(Path.Combine(TestContext.CurrentContext.TestDirectory, "AlnoLixTree.sql"));
			using (MySqlConnection c = new MySqlConnection(ConnectionString))
			{
				c.Open();
				new MySqlCommand(schema, c).ExecuteNonQuery();
			}
		}

		/// <summary>A new session on the test repository.</summary>
		internal static Root Open()
		{
			return new Root(ConnectionString);
		}
	}
}
