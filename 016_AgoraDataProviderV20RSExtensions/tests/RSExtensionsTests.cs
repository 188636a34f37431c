using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Agora.DataProvider.V20.Tests;
using Microsoft.ReportingServices.QueryDesigners;
using NUnit.Framework;
using RS = Microsoft.ReportingServices.DataProcessing;

namespace Agora.DataProvider.V20.RSExtensions.Tests
{
    /// <summary>
    /// The Reporting Services extension as the report server and the report designer call it,
    /// over the provider's connection to the local engine behind its licence gate (014's
    /// LocalEngine, which pools a started session for ANNA).
    /// </summary>
    [TestFixture, Apartment(System.Threading.ApartmentState.STA)]
    public class RSExtensionsTests
    {
        private const string SQL = "SET QUERYMODE DETAIL_REPORT\n" +
            "SELECT [Vision.SA_CUSTOMER.CUST_CODE], [Vision.SA_CUSTOMER.CUST_NAME] FROM [Vision.SA_CUSTOMER] " +
            "WHERE [Vision.SA_CUSTOMER.REGION] = @Region";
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

        /// <summary>The report server's connection: the data source's string, then its stored credentials.</summary>
        private RS.IDbConnectionExtension Opened()
        {
            S = LocalEngine.Start();
            RS.IDbConnectionExtension Con = new LsAgConnectionWrapper();
            Con.ConnectionString = "URL=LocalClient";
            Con.IntegratedSecurity = false;
            Con.UserName = "ANNA";
            Con.Password = "secret1";
            LocalEngine.Dismissing(() => { Con.Open(); return 0; });
            return Con;
        }

        /// <summary>The report server runs the data set's Fenteno SQL with a report parameter and reads its rows.</summary>
        [Test]
        public void TheReportServerReadsAFentenoSqlWithAParameter()
        {
            var Con = Opened();
            var Cmd = Con.CreateCommand();
            Cmd.CommandText = SQL;
            var Region = Cmd.CreateParameter();
            Region.ParameterName = "Region";
            Region.Value = "SOUTH";
            Cmd.Parameters.Add(Region);
            var Rows = new List<string>();
            using (var Reader = Cmd.ExecuteReader(RS.CommandBehavior.SingleResult))
            {
                Assert.That(Reader.FieldCount, Is.EqualTo(2));
                while (Reader.Read()) Rows.Add(Reader.GetValue(0) + "|" + Reader.GetValue(1));
            }
            Assert.That(Rows, Is.EqualTo(new[] { "C002|Birch Supplies" }));
            Assert.That(Cmd.CommandText, Is.EqualTo(SQL));
        }

        /// <summary>
        /// Credentials replace any user name and password already in the string; with
        /// integrated security they give way to it.
        /// </summary>
        [Test]
        public void CredentialsReplaceThoseInTheConnectionString()
        {
            RS.IDbConnectionExtension Con = new LsAgConnectionWrapper();
            Con.ConnectionString = "URL=LocalClient;UserName=OLD;PASSWORD=old";
            Con.UserName = "ANNA";
            Con.Password = "secret1";
            Assert.That(Con.ConnectionString, Is.EqualTo("URL=LocalClient;username=ANNA;password=secret1"));
            Con.IntegratedSecurity = true;
            Assert.That(Con.ConnectionString, Is.EqualTo("URL=LocalClient;Integrated Security=SSPI"));
        }

        /// <summary>
        /// The report designer opens the query designer on the data set's command: the Fenteno
        /// SQL editor shows the command's text, edits go back into the command, and the
        /// toolbar's run button runs the SQL into the editor's grid (the tool's own web-service
        /// session start is refused behind the gate, so the test hands it the started session).
        /// </summary>
        [Test]
        public void TheQueryDesignerEditsAndRunsTheCommand()
        {
            var Con = Opened();
            var Cmd = Con.CreateCommand();
            Cmd.CommandText = "SELECT";
            var Designer = new LsAgQueryDesigner();
            var Host = new QueryDesignerHost(Designer, Con, Cmd);
            Assert.That(LocalEngine.Dismissing(() => Host.Initialize()), Is.True);
            var Tool = Designer.mCtl.QueryClass;
            Assert.That(Tool.AgoraLogon((object)S.Client), Is.True);
            Sparing(Host, () => { Host.Show(); Application.DoEvents(); });
            Assert.That(Tool.pSQLString, Is.EqualTo("SELECT"));
            Tool.pSQLString = SQL.Replace("@Region", "'SOUTH'");
            Assert.That(Cmd.CommandText, Is.EqualTo(Tool.pSQLString));

            var Run = Designer.toolbar.Buttons.Cast<ToolBarButton>().Single();
            var Click = typeof(ToolBar).GetMethod("OnButtonClick", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic);
            Sparing(Host, () => Click.Invoke(Designer.toolbar, new object[] { new ToolBarButtonClickEventArgs(Run) }));
            var Sheet = Tool.pUserCtrlSQLEditor.FpSpreadOutput.Sheets[0];
            Assert.That(Sheet.RowCount, Is.EqualTo(1));
            Assert.That(Sheet.Cells[0, 1].Value, Is.EqualTo("Birch Supplies"));
            Host.Close();
            Assert.That(Cmd.CommandText, Is.EqualTo(Tool.pSQLString));
        }
    }
}
