using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Linq;
using System.Windows.Forms;
using Agora.DataProvider.V20.Tests;
using Microsoft.DataWarehouse.Design;
using Microsoft.ReportingServices.DataExtensions;
using Microsoft.ReportingServices.QueryDesigners;
using NUnit.Framework;

namespace Agora.DataProvider.V20.DataWarehouseExtensions.Tests
{
    /// <summary>
    /// The designer extensions as the business-intelligence designers call them, over the
    /// provider's connection to the local engine behind its licence gate (014's LocalEngine,
    /// which pools a started session for ANNA).
    /// </summary>
    [TestFixture, Apartment(System.Threading.ApartmentState.STA)]
    public class DataWarehouseExtensionsTests
    {
        private LocalEngine S;

        /// <summary>Runs Work while a timer closes every other window that comes up (the tool's message boxes).</summary>
        private static void Sparing(Form Keep, System.Action Work)
        {
            var Ticker = new Timer { Interval = 200 };
            Ticker.Tick += (s, e) => { foreach (Form F in Application.OpenForms.Cast<Form>().ToList()) if (F != Keep) F.Close(); };
            Ticker.Start();
            try { Work(); }
            finally { Ticker.Dispose(); }
        }

        [TearDown]
        public void EngineStop()
        {
            if (S != null) S.Stop();
            S = null;
        }

        private LsAgConnection20 Opened()
        {
            S = LocalEngine.Start();
            var Con = (LsAgConnection20)LsAgProviderFactory.Instance.CreateConnection();
            Con.ConnectionString = LocalEngine.CONNECTION;
            LocalEngine.Dismissing(() => { Con.Open(); return 0; });
            return Con;
        }

        /// <summary>
        /// The data-source-view designer asks for the tables without a restriction: the schema
        /// asks once for product and superfield (a cancel gives an empty table and asks again),
        /// then lists the product's tables under that schema and keeps the choice.
        /// </summary>
        [Test]
        public void TheWarehouseSchemaAsksOnceForTheProductAndListsItsTables()
        {
            IDbSchema Schema = new LsAgWarehouseSchema();
            Schema.DbConnection = Opened();
            var Answer = DialogResult.Cancel;
            var Asked = new List<string>();
            var Ticker = new Timer { Interval = 200 };
            Ticker.Tick += (s, e) =>
            {
                foreach (Form F in Application.OpenForms.Cast<Form>().ToList())
                {
                    var Lookup = F as LsAgDataWarehouseSchemaLookup;
                    if (Lookup == null) { F.Close(); continue; }
                    Asked.AddRange(Lookup.lstSchema.Items.Cast<DataRowView>().Select(r => (string)r["Schema"]));
                    if (Answer == DialogResult.Cancel) { F.Close(); continue; }
                    Lookup.lstSchema.SelectedIndex = 0;
                    Lookup.btnOK.PerformClick();
                }
            };
            Ticker.Start();
            try
            {
                Assert.That(Schema.GetSchema("Tables", null).Columns.Count, Is.EqualTo(0));
                Answer = DialogResult.OK;
                var Tables = Schema.GetSchema("Tables", null);
                Assert.That(Asked.Count, Is.EqualTo(2));
                Assert.That(Asked[0], Does.StartWith("Vision-"));
                Assert.That(Tables.Rows.Cast<DataRow>().Select(r => (string)r["TableName"]), Has.Member("SA_CUSTOMER"));
                Assert.That(Tables.Rows.Cast<DataRow>().Select(r => (string)r["SchemaName"]).Distinct(), Is.EqualTo(new[] { Asked[0] }));
                Assert.That(Schema.GetSchema("Tables", null).Rows.Count, Is.EqualTo(Tables.Rows.Count));
                Assert.That(Asked.Count, Is.EqualTo(2));
            }
            finally
            {
                Ticker.Dispose();
            }
        }

        /// <summary>
        /// The report designer opens the query designer on a data set's command: the Fenteno SQL
        /// editor shows the command's text, and edits go back into the command.
        /// </summary>
        [Test]
        public void TheQueryDesignerEditsTheCommand()
        {
            var Con = new ConnectionWrapper(Opened());
            var Cmd = Con.CreateCommand();
            Cmd.CommandText = "SELECT";
            var Designer = new LsAgQueryDesigner();
            var Host = new QueryDesignerHost(Designer, Con, Cmd);
            Assert.That(LocalEngine.Dismissing(() => Host.Initialize()), Is.True);
            Sparing(Host, () => { Host.Show(); Application.DoEvents(); });
            var Tool = Designer.mCtl.QueryClass;
            Assert.That(Tool.pSQLString, Is.EqualTo("SELECT"));
            Tool.pSQLString = "SET QUERYMODE DETAIL_REPORT\nSELECT [Vision.SA_CUSTOMER.CUST_NAME] FROM [Vision.SA_CUSTOMER]";
            Assert.That(Cmd.CommandText, Is.EqualTo(Tool.pSQLString));
            Assert.That(Designer.DesignerQueryString, Is.EqualTo(Tool.pSQLString));
            Host.Close();
        }
    }
}
