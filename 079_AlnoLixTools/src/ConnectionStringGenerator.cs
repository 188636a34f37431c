/*
 * Builds SQL Server and Oracle connection strings from their parts, and reads or rewrites single
 * key values in an existing connection string. The builders insert their inputs into the string as
 * given. The readers match keys by their exact text, such as "Data Source=", and treat ';' as the
 * end of a value.
 */
using System;
using System.Text.RegularExpressions;

namespace AlnoLix.Tools
{
    /// <summary>
    /// Helper class to create connection strings to the database
    /// </summary>
    public class ConnectionStringGenerator
    {
        #region Connection String From Key Values
        private const string Const_DataSource = "Data Source";
        private const string Const_InitialCatalog = "Initial Catalog";
        private const string Const_UserID = "User ID";
        private const string Const_Password = "Password";
        private const string Const_IntegratedSecurity = "Integrated Security";
        private const string Const_SSPI = "SSPI";
        /// <summary>
        /// Carries its own leading ';' because the Oracle builder appends it straight after the
        /// password.
        /// </summary>
        private const string Const_ENLIST = ";enlist=false";

        /// <summary>
        /// Private constructor; the class exposes only static members.
        /// </summary>
        private ConnectionStringGenerator() { }

        /// <summary>
        /// Create SQLServer Connection String
        /// </summary>
        /// <param name="server">datasource</param>
        /// <param name="database">initial catalog</param>
        /// <param name="userID">username</param>
        /// <param name="password">password</param>
        /// <returns></returns>
        public static string CreateSqlServer_ConnectionString(string server, string database, string userID, string password)
        {
            // Example: ("srv","db","u","p") gives Data Source=srv;Initial Catalog=db;User
            // ID=u;Password="p", and only the password is wrapped in double quotes.
            return string.Format("{0}={1};{2}={3};{4}={5};{6}=\"{7}\"", Const_DataSource, server, Const_InitialCatalog, database, Const_UserID, userID,Const_Password, password);
        }

        /// <summary>
        /// Create SQLServer Connection String
        /// </summary>
        /// <param name="server"></param>
        /// <param name="database"></param>
        /// <returns></returns>
        public static string CreateSqlServer_ConnectionString(string server, string database)
        {
            // Uses Windows authentication instead of credentials, e.g. Data Source=srv;Initial
            // Catalog=db;Integrated Security=SSPI.
            return string.Format("{0}={1};{2}={3};{4}={5}", Const_DataSource, server, Const_InitialCatalog, database,Const_IntegratedSecurity,Const_SSPI);
        }

        /// <summary>
        /// Create Oracle Connection String
        /// </summary>
        /// <param name="database">datasource</param>
        /// <param name="user">username</param>
        /// <param name="password">password</param>
        /// <returns></returns>
        public static string CreateOracle_ConnectionString(string database, string user, string password)
        {
            // Oracle strings have no Initial Catalog: the database goes into Data Source and the
            // password is not quoted, e.g. Data Source=orcl;User ID=u;Password=p;enlist=false.
            return string.Format("{0}={1};{2}={3};{4}={5}{6}",Const_DataSource, database, Const_UserID, user,Const_Password, password,Const_ENLIST);
        }

        /// <summary>
        /// Gets datasource and user id from connectionstring
        /// </summary>
        /// <param name="connectionString">connection string to db</param>
        public static void GetDatasourceAndUserid(string connectionString, out string dataSource, out string userId)
        {
            dataSource = null;
            userId = null;
            string key;

            // Extract datasource from original string
            key = Const_DataSource + "=";
            // Either out value stays null when its key is absent, and the key must appear exactly
            // as written, with no spaces around '='.
            dataSource = Helper_ExtractString(connectionString, key, ";");
            // Extract userid from original string
            key = Const_UserID + "=";
            userId = Helper_ExtractString(connectionString, key, ";");
        }

        private static string Helper_ExtractString(string source, string startDelimiter, string endDelimiter)
        {
            int posBegin = 0;
            int posEnd = 0;

            // Finds only the first occurrence. The value runs to the next end delimiter, or to the
            // end of the string, and is then trimmed. Example: "Data Source= srv ;User ID=u" with
            // "Data Source=" yields "srv".
            posBegin = source.IndexOf(startDelimiter, 0);
            if (posBegin == -1)
                return null;
            posBegin += startDelimiter.Length;
            posEnd = source.IndexOf(endDelimiter, posBegin);
            if (posEnd == -1)
                posEnd = source.Length;
            return source.Substring(posBegin, posEnd - posBegin).Trim();
        }

        public static string ReplaceInitialCatalog(string connectionString, string newInitialCatalog)
        {
            string withCatalog = Const_InitialCatalog + "=" + newInitialCatalog;
            // [^;]+ needs at least one character, so a string without the key, or with "Initial
            // Catalog=" followed directly by ';', is returned unchanged; every match is replaced.
            string patternInitialCatalog = Const_InitialCatalog + "=[^;]+";
            return System.Text.RegularExpressions.Regex.Replace(connectionString, patternInitialCatalog, withCatalog);
        }

        public static string GetInitialCatalog(string connectionString)
        {
            string patternInitialCatalog = Const_InitialCatalog + "=[^;]+";
            Match match = System.Text.RegularExpressions.Regex.Match(connectionString, patternInitialCatalog);
            if (match.Success)
            {
                return match.Value.Replace(Const_InitialCatalog + "=",string.Empty);
            }
            else
            {
                // Returns an empty string, not null, when no non-empty Initial Catalog is found.
                return string.Empty;
            }
        }
        #endregion
    }
}
