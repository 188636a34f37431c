using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Linq;
using NUnit.Framework;

namespace Agora.DataProvider.V20.Tests
{
    /// <summary>
    /// The provider's jobs through its factory against the local engine on the sample database
    /// (LocalEngine): open from the pool, a Fenteno SQL with a bound parameter read through the
    /// reader, GetSchema's products and tables, and the error paths they rest on.
    /// </summary>
    [TestFixture, Apartment(System.Threading.ApartmentState.STA)]
    public class DataProviderTests
    {
        private LocalEngine S;

        [TearDown]
        public void EngineStop()
        {
            if (S != null) S.Stop();
            S = null;
        }

        private DbConnection Opened()
        {
            S = LocalEngine.Start();
            var Con = LsAgProviderFactory.Instance.CreateConnection();
            Con.ConnectionString = LocalEngine.CONNECTION;
            LocalEngine.Dismissing(() => { Con.Open(); return 0; });
            Assert.That(Con.State, Is.EqualTo(ConnectionState.Open));
            return Con;
        }

        [Test]
        public void AFentenoSqlWithBoundParametersReadsItsRows()
        {
            var Con = Opened();
            var Cmd = Con.CreateCommand();
            Cmd.CommandText = "SET QUERYMODE DETAIL_REPORT\n" +
                "SELECT [Vision.SA_CUSTOMER.CUST_CODE], [Vision.SA_CUSTOMER.CUST_NAME] FROM [Vision.SA_CUSTOMER] " +
                "WHERE [Vision.SA_CUSTOMER.REGION] = @Region AND [Vision.SA_CUSTOMER.BALANCE] > @Min";
            var Region = LsAgProviderFactory.Instance.CreateParameter();
            Region.ParameterName = "Region";
            Region.Value = "SOUTH";
            Cmd.Parameters.Add(Region);
            var Min = LsAgProviderFactory.Instance.CreateParameter();
            Min.ParameterName = "Min";
            Min.Value = 0;
            Cmd.Parameters.Add(Min);
            var Rows = new List<string>();
            using (var Reader = Cmd.ExecuteReader())
            {
                Assert.That(Reader.FieldCount, Is.EqualTo(2));
                Assert.That(Reader.NextResult(), Is.False);
                while (Reader.Read()) Rows.Add(Reader.GetString(0) + "|" + Reader.GetValue(1));
            }
            Assert.That(Rows, Is.EqualTo(new[] { "C002|Birch Supplies" }));
            // The text keeps its @names, so the command runs again with new values.
            Region.Value = "NORTH";
            Min.Value = 1000;
            Assert.That(Cmd.ExecuteScalar(), Is.EqualTo("C001"));
        }

        [Test]
        public void ASchemaOnlyReaderReturnsTheColumns()
        {
            var Con = Opened();
            var Cmd = Con.CreateCommand();
            Cmd.CommandText = "SELECT [Vision.SA_CUSTOMER.CUST_CODE], [Vision.SA_CUSTOMER.CUST_NAME] FROM [Vision.SA_CUSTOMER]\n" +
                "SET QUERYMODE DETAIL_REPORT";
            using (var Reader = Cmd.ExecuteReader(CommandBehavior.SchemaOnly))
            {
                Assert.That(Reader.FieldCount, Is.EqualTo(2));
                Assert.That(Reader.GetName(0), Does.Contain("CUST_CODE"));
            }
        }

        [Test]
        public void GetSchemaListsTheProductsAndTheirTables()
        {
            var Con = Opened();
            var Products = Con.GetSchema("Products", new string[0]);
            Assert.That(Products.Rows.Cast<DataRow>().Select(r => (string)r["Code"]), Has.Member("Vision"));
            var Tables = Con.GetSchema("Tables", new[] { "[Vision]-[]-[]", "" });
            Assert.That(Tables.Rows.Cast<DataRow>().Select(r => (string)r["TableName"]), Has.Member("SA_CUSTOMER"));
            Assert.That(Tables.Rows.Cast<DataRow>().Select(r => (string)r["SchemaName"]).Distinct(), Is.EqualTo(new[] { "Vision--" }));
            // The unique key columns of the product, asked for with the schema name alone.
            var Keys = LocalEngine.Dismissing(() => Con.GetSchema("UniqueKeyColumns", new[] { "Vision--" }));
            Assert.That(Keys.Rows.Cast<DataRow>().Select(r => r["TableName"] + "." + r["ColumnName"]), Has.Member("BA.CODE"));
        }

        [Test]
        public void AQueryErrorFailsTheCommandButDoesNotBreakTheSession()
        {
            var Con = Opened();
            var Cmd = Con.CreateCommand();
            Cmd.CommandText = "SET QUERYMODE DETAIL_REPORT\nSELECT [Vision.SA_CUSTOMER.NO_SUCH_FIELD] FROM [Vision.SA_CUSTOMER]";
            Assert.That(() => Cmd.ExecuteReader(), Throws.Exception.With.Message.Contains("NO_SUCH_FIELD"));
            Assert.That(Con.State, Is.Not.EqualTo(ConnectionState.Broken));
            Cmd.CommandText = "SET QUERYMODE DETAIL_REPORT\nSELECT [Vision.SA_CUSTOMER.CUST_CODE] FROM [Vision.SA_CUSTOMER]";
            Assert.That(Cmd.ExecuteScalar(), Is.EqualTo("C001"));
        }

        [Test]
        public void AClosedConnectionLogsOffAndThePooledSessionIsTakenAgain()
        {
            var Con = Opened();
            Con.Close();
            Assert.That(S.Client.Users.LogonDone, Is.False);
            Assert.That(S.Pooled.Available, Is.True);
            var Again = LsAgProviderFactory.Instance.CreateConnection();
            Again.ConnectionString = LocalEngine.CONNECTION.ToUpper().Replace("SECRET1", "secret1");
            LocalEngine.Dismissing(() => { Again.Open(); return 0; });
            Assert.That(((LsAgConnection20)Again).mInternalConnection, Is.SameAs(S.Pooled));
            Assert.That(S.Client.Users.LogonDone, Is.True);
            Assert.That(S.Pooled.Available, Is.False);
        }
    }
}
