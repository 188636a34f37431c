using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using Agora.Athena.Connections;
using Agora.Athena.Datasources;
using NUnit.Framework;

namespace Agora.Athena.Tests
{
    /// <summary>
    /// An SQSLINK formula run against the engine's sample product (017's src/Database scripts, in a
    /// MariaDB database of its own reached through ODBC driver "MariaDB Unicode"), behind the
    /// engine's licence gate as 018's test helper LocalSession sets it up: the client settings
    /// store and install folder as the setup leaves them, the engine's start steps after its
    /// development-key check and the gateway's session objects as its SessionStart builds them.
    /// The key check stays closed. That session is the one engine connection of Athena's pool,
    /// as Connect leaves a connection whose SessionStart succeeded; the formula's own logon
    /// (ANNA / secret1) and query then run through Athena's code.
    /// </summary>
    [TestFixture, Apartment(System.Threading.ApartmentState.STA)]
    public partial class SqsQueryTests
    {
        private const BindingFlags ANY = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic;
        private Agora.Gateway.Tests.LocalSession _session;

        private static object Member(object target, string name)
        {
            for (var type = target.GetType(); type != null; type = type.BaseType)
            {
                var field = type.GetField(name, ANY);
                if (field != null) return field.GetValue(target);
            }
            return null;
        }

        [OneTimeSetUp]
        public void EngineStart()
        {
            _session = Agora.Gateway.Tests.LocalSession.Start();

            // Athena's pool of one connection, connected to that session.
            var manager = AthenaConnectionManager.Instance;
            manager.EngineConnectionString = "URL=LocalClient";
            manager.EngineConnectionPoolSize = 1;
            manager.InitEngineConnections(false);
            var connection = ((List<AthenaAgoraEngineConnection>)Member(manager, "_engineConnections")).Last();
            typeof(AthenaAgoraEngineConnection).GetField("_Engine", ANY).SetValue(connection, _session.Client);
            typeof(AthenaAgoraEngineConnection).GetField("_connected", ANY).SetValue(connection, true);
        }

        [OneTimeTearDown]
        public void EngineStop()
        {
            ((List<AthenaAgoraEngineConnection>)Member(AthenaConnectionManager.Instance, "_engineConnections")).Clear();
            _session.Stop();
        }

        [Test]
        public void SqsLinkReadsTheSampleDatabase()
        {
            AthenaWorkbook wb = new AthenaWorkbook(10, 4, "ANNA", "secret1");
            AthenaWorksheet sheet = wb.GetSheetAt(0);
            sheet.SetFormulaAt("A1", "C002");
            sheet.SetFormulaAt("B1", "=SQSLINK(\"SET QUERYMODE DETAIL_REPORT SELECT [Vision.SA_CUSTOMER.CUST_NAME] FROM [Vision.SA_CUSTOMER] WHERE [Vision.SA_CUSTOMER.CUST_CODE] = '\"&A1&\"'\")");
            _session.Dismissing(() => { wb.Recalculate(); return 0; });
            Assert.AreEqual("Birch Supplies", sheet.GetCellAt(0, 1).GetString());
        }
    }
}
