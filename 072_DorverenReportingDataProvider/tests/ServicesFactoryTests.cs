/*
 * Runs the reporting data provider end to end against the repository described in Repository.
 * SetUp lays out a temporary JRE home and provider root, Connect initializes the static
 * ServicesFactory and opens a metadata service, and each test drives export services through an
 * executor and reads the rows back. Each expected row list follows from the sample rows once the
 * test's parameters and sorting are applied.
 */
using System;
using System.Collections.Generic;
using System.Data.Common;
using System.IO;
using System.Linq;
using Dorveren.Reporting.DataProvider;
using NUnit.Framework;

namespace Dorveren.Reporting.DataProvider.Tests
{
    // Runs the reporting data provider as the program joins it: ServicesFactory (072) loads the bridge (071), which
    // serves the stand-in PMDP provider (stubs/pmdp), and the metadata service of 070 by name.
    [TestFixture]
    public class ServicesFactoryTests
    {
        /// <summary>
        /// Keeps only error messages, in order, so tests can check them by index; warnings and
        /// information are dropped.
        /// </summary>
        private class Reporter : IErrorReporter
        {
            public readonly List<string> Errors = new List<string>();
            public void Error(string error) { Errors.Add(error); }
            public void Error(Exception e) { Errors.Add(e.Message); }
            public void Warning(string warning) { }
            public void Information(string information) { }
        }

        /// <summary>
        /// Orders under Sales/Europe has five rows and a fixed Region parameter on its Country
        /// column. Customers under Sales has four rows with lookup, shortcut, hierarchy and
        /// cascading parameters. The Geo dimension puts DE and FR under EU, and AT and US under
        /// Other.
        /// </summary>
        private const string Repository = @"<repository name='Root'>
  <group name='Sales' displayName='Sales'>
    <group name='Europe' displayName='Europe'>
      <service name='Orders' displayName='Orders' description='Orders by customer'>
        <column name='Customer' type='TEXT'/>
        <column name='Country' type='TEXT'/>
        <column name='Amount' type='DECIMAL'/>
        <column name='Quantity' type='INTEGER'/>
        <column name='OrderDate' type='DATETIME'/>
        <parameter name='Country' type='TEXT' condition='EQUAL' list='true' mandatory='true'/>
        <parameter name='Region' type='TEXT' condition='EQUAL' column='Country' fixed='DE'/>
        <parameter name='AmountRange' type='DECIMAL' condition='BETWEEN' column='Amount' range='true'/>
        <row Customer='Adler' Country='DE' Amount='10.50' Quantity='1' OrderDate='2020-01-02T00:00:00'/>
        <row Customer='Bauer' Country='DE' Amount='99.00' Quantity='7' OrderDate='2020-03-04T00:00:00'/>
        <row Customer='Dupont' Country='FR' Amount='50.00' Quantity='2' OrderDate='2020-02-01T00:00:00'/>
        <row Customer='Chef' Country='DE' Amount='42.25' Quantity='3' OrderDate='2020-05-06T00:00:00'/>
        <row Customer='Ernst' Country='AT' Amount='5.00' Quantity='4' OrderDate='2020-06-07T00:00:00'/>
      </service>
    </group>
    <service name='Customers' displayName='Customers'>
      <column name='Customer' type='TEXT'/>
      <column name='Country' type='TEXT' sorting='ASCENDING'/>
      <parameter name='Area' type='HIERARCHY' condition='IN' column='Country' dimension='Geo' list='true'/>
      <parameter name='Country' type='TEXT' condition='EQUAL' source='EXPORT_SERVICE' sourceName='Customers'/>
      <parameter name='Market' type='TEXT' condition='EQUAL' column='Country' source='SHORTCUT_RESOLVER'>
        <shortcut name='Home' description='Home market' value='DE'/>
      </parameter>
      <parameter name='Region' type='TEXT' condition='EQUAL' column='Country' cascadingParent='Country'/>
      <parameter name='City' type='TEXT' condition='EQUAL' column='Country' cascadingParent='Region'/>
      <row Customer='Adler' Country='DE'/>
      <row Customer='Dupont' Country='FR'/>
      <row Customer='Ernst' Country='AT'/>
      <row Customer='Smith' Country='US'/>
    </service>
  </group>
  <dimension name='Geo'>
    <hierarchy name='Countries'>
      <node name='EU'><node name='DE'/><node name='FR'/></node>
      <node name='Other'><node name='AT'/><node name='US'/></node>
    </hierarchy>
  </dimension>
</repository>";

        private string root;
        private string jreHome;
        private string providerRoot;
        private Reporter reporter;

        [SetUp]
        public void SetUp()
        {
            // A fresh GUID-named folder for each test keeps runs from sharing files.
            root = Path.Combine(Path.GetTempPath(), "dataprovider-test-" + Guid.NewGuid().ToString("N"));
            jreHome = Path.Combine(root, "jre");
            providerRoot = Path.Combine(root, "provider");
            // Initialize rejects a JRE home that does not exist; this one has an empty jvm.dll
            // under bin/server and is accepted by Connect's initialization.
            Directory.CreateDirectory(Path.Combine(jreHome, "bin", "server"));
            File.WriteAllText(Path.Combine(jreHome, "bin", "server", "jvm.dll"), "");
            // Both version folders must exist, because removing V1.1.2 makes Initialize report an
            // invalid provider path even for V120. The repository goes only into V1.2.0, and
            // deleting it makes a V120 connection fail.
            Directory.CreateDirectory(Path.Combine(providerRoot, "V1.1.2"));
            Directory.CreateDirectory(Path.Combine(providerRoot, "V1.2.0"));
            File.WriteAllText(Path.Combine(providerRoot, "V1.2.0", "repository.xml"), Repository);
            reporter = new Reporter();
        }

        [TearDown]
        public void TearDown()
        {
            // Dispose resets the factory before the folder is deleted, so every test starts
            // uninitialized; the test expecting GetMetadataService to throw before Initialize
            // depends on this.
            ServicesFactory.Dispose();
            Directory.Delete(root, true);
        }

        private IMetadataService Connect()
        {
            // Heap sizes are given explicitly, so no provider.properties file is needed.
            // Initialize must succeed before GetMetadataService, and the reporter's errors become
            // the failure message.
            FactoryParameters parameters = new FactoryParameters(ProviderVersion.V120, jreHome, providerRoot);
            parameters.JavaHeapMinimumSize = 64;
            parameters.JavaHeapMaximumSize = 256;
            Assert.That(ServicesFactory.Initialize(parameters, reporter), Is.True, string.Join("; ", reporter.Errors));
            ConnectionParameters connection = new ConnectionParameters("localhost", 8080);
            connection.Username = "report";
            // Returns null when the provider cannot be reached, as when repository.xml is missing.
            return ServicesFactory.GetMetadataService(connection);
        }

        [Test]
        public void ExportServiceRunsWithParameterAndSorting()
        {
            IMetadataService metadata = Connect();
            Assert.That(metadata, Is.Not.Null, string.Join("; ", reporter.Errors));

            IExportServiceGroup group = metadata.FindGroup("Sales/Europe");
            Assert.That(group.UniqueName, Is.EqualTo("Europe"));
            Assert.That(group.Parent.UniqueName, Is.EqualTo("Sales"));
            Assert.That(group.Services.Contains("Orders"), Is.True);

            // A service is found by bare name here and by full path elsewhere, and it is the same
            // object the group's Services holds.
            IExportService service = metadata.FindService("Orders");
            Assert.That(service, Is.SameAs(group.Services["Orders"]));
            Assert.That(service.Columns["Amount"].Type, Is.EqualTo(DataType.Decimal));

            IExportServiceExecutor executor = service.GetExecutor();
            executor.AddOutputColumn("Customer");
            executor.AddOutputColumn(service.Columns["Amount"]);
            executor.AddOutputColumn("Quantity");
            executor.AddOutputColumn("OrderDate");
            // An array gives Country, a list parameter, two values.
            executor.SetParameterValue("Country", new[] { "DE", "AT" });
            executor.SetColumnSorting("Amount", ColumnSortingOrder.Descending);

            // Country DE or AT keeps Adler, Bauer, Chef and Ernst, and Region DE drops Ernst.
            // Amounts 99.00, 42.25 and 10.50 in descending order give Bauer, Chef, Adler.
            List<string> customers = new List<string>();
            using (DbDataReader reader = executor.Execute())
            {
                // FieldCount is the number of output columns added, not the service's five
                // columns.
                Assert.That(reader.FieldCount, Is.EqualTo(4));
                while (reader.Read())
                {
                    customers.Add(reader.GetString(0));
                    if (reader.GetString(0) == "Bauer")
                    {
                        Assert.That(reader.GetDecimal(1), Is.EqualTo(99.00m));
                        Assert.That(reader.GetInt64(2), Is.EqualTo(7L));
                        Assert.That(reader.GetDateTime(3), Is.EqualTo(new DateTime(2020, 3, 4)));
                    }
                }
            }
            // the fixed parameter Region keeps DE only; Country DE/AT; Amount descending
            Assert.That(customers, Is.EqualTo(new[] { "Bauer", "Chef", "Adler" }));
            metadata.Close();
        }

        [Test]
        public void ColumnTypesStayWithTheirColumnsWhenAnOutputColumnIsNamedInAnotherCase()
        {
            IExportServiceExecutor executor = Connect().FindService("Orders").GetExecutor();
            // The name differs in case from the service's Customer column. Field 1, Amount, must
            // still report the decimal type.
            executor.AddOutputColumn("customer");
            executor.AddOutputColumn("Amount");
            executor.SetParameterValue("Country", "DE");
            using (DbDataReader reader = executor.Execute())
            {
                Assert.That(reader.GetFieldType(1), Is.EqualTo(typeof(decimal)));
            }
        }

        [Test]
        public void InitializeChecksJavaRuntimeProviderFoldersAndHeapSizes()
        {
            FactoryParameters noJre = new FactoryParameters(ProviderVersion.V120, Path.Combine(root, "nojre"), providerRoot);
            Assert.That(ServicesFactory.Initialize(noJre, reporter), Is.False);
            // Errors accumulate across Initialize calls. The null-reporter call below throws
            // instead of adding an entry, so the later checks read indices 1 and 2.
            Assert.That(reporter.Errors[0], Does.Contain("is not valid JRE home directory"));
            // without a reporter the error is thrown
            Assert.Throws<DataProviderException>(() => ServicesFactory.Initialize(noJre, null));

            // The folder is restored right after, so only this check fails.
            Directory.Delete(Path.Combine(providerRoot, "V1.1.2"));
            Assert.That(ServicesFactory.Initialize(new FactoryParameters(ProviderVersion.V120, jreHome, providerRoot), reporter), Is.False);
            Assert.That(reporter.Errors[1], Does.Contain("is not valid provider path"));
            Directory.CreateDirectory(Path.Combine(providerRoot, "V1.1.2"));

            // heap sizes not given: the provider's settings file gives them
            string properties = Path.Combine(providerRoot, "V1.2.0", "provider.properties");
            // A minimum of 512 above a maximum of 128 is rejected.
            File.WriteAllText(properties, "# JVM\njava.heap.minimum=512\njava.heap.maximum=128\n");
            Assert.That(ServicesFactory.Initialize(new FactoryParameters(ProviderVersion.V120, jreHome, providerRoot), reporter), Is.False);
            Assert.That(reporter.Errors[2], Is.EqualTo("JVM memory settings are not valid."));

            File.WriteAllText(properties, "java.heap.minimum=64\njava.heap.maximum=128\n");
            FactoryParameters good = new FactoryParameters(ProviderVersion.V120, jreHome, providerRoot);
            // With 64 and 128 Initialize succeeds and writes the file's sizes back into the
            // FactoryParameters passed in.
            Assert.That(ServicesFactory.Initialize(good, reporter), Is.True);
            Assert.That(good.JavaHeapMinimumSize, Is.EqualTo(64));
            Assert.That(good.JavaHeapMaximumSize, Is.EqualTo(128));
        }

        [Test]
        public void MetadataServiceNeedsInitializedFactoryAndReachableProvider()
        {
            Assert.Throws<InvalidOperationException>(() => ServicesFactory.GetMetadataService(new ConnectionParameters("localhost", 8080)));

            File.Delete(Path.Combine(providerRoot, "V1.2.0", "repository.xml"));
            // Without repository.xml the factory still initializes, but the connection fails.
            // Connect then returns null, and the error names the host and port.
            Assert.That(Connect(), Is.Null);
            Assert.That(reporter.Errors, Has.Some.Contains("Unable to connect to server localhost:8080"));
        }

        [Test]
        public void PagedExecutionReadsPageByPage()
        {
            IExportServiceExecutor executor = Connect().FindService("Sales/Europe/Orders").GetExecutor();
            executor.AddAllOutputColumns();
            executor.SetParameterValue("Country", "DE");
            executor.SetColumnSorting("Customer", ColumnSortingOrder.Ascending);
            // Three DE rows at page size 2 give two pages: Adler and Bauer, then Chef.
            executor.PageSize = 2;

            IResultReader result = executor.ExecuteNative();
            Assert.That(result.Success, Is.True);
            Assert.That(result.IsPaged, Is.True);
            Assert.That(result.PageCount, Is.EqualTo(2));
            // Without PageFlowing, Read would stop after Bauer at the end of page 0.
            result.PageFlowing = true;
            List<string> customers = new List<string>();
            while (result.Read())
            {
                customers.Add(result.GetStringValue("Customer"));
            }
            result.Close();
            Assert.That(customers, Is.EqualTo(new[] { "Adler", "Bauer", "Chef" }));

            // The executor is reused after the native reader is closed. The DbDataReader shows
            // each page as a result set, so NextResult moves from page 0 to page 1 and then
            // reports no more.
            using (DbDataReader reader = executor.Execute())
            {
                Assert.That(reader.Read() && reader.Read(), Is.True);
                Assert.That(reader.Read(), Is.False);
                Assert.That(reader.NextResult(), Is.True);
                Assert.That(reader.Read(), Is.True);
                Assert.That(reader["Customer"], Is.EqualTo("Chef"));
                Assert.That(reader.Read(), Is.False);
                Assert.That(reader.NextResult(), Is.False);
            }
        }

        [Test]
        public void ExecutorRejectsInvalidParameterValues()
        {
            IExportServiceExecutor executor = Connect().FindService("Orders").GetExecutor();
            // With no output columns Execute returns null instead of throwing.
            Assert.That(executor.Execute(), Is.Null, "no output columns");
            executor.AddOutputColumn("Customer");

            // Setting a value throws for an unknown parameter, for the fixed Region, and for an
            // int given to the TEXT parameter Country.
            Assert.Throws<InvalidOperationException>(() => executor.SetParameterValue("Nothing", "x"));
            Assert.Throws<InvalidOperationException>(() => executor.SetParameterValue("Region", "FR"), "fixed");
            Assert.Throws<InvalidOperationException>(() => executor.SetParameterValue("Country", 5), "type");

            // Mandatory Country was never set. ExecuteNative still returns a reader, whose Success
            // is false and whose Read returns false at once.
            IResultReader result = executor.ExecuteNative();
            Assert.That(result.Success, Is.False);
            Assert.That(result.Errors, Has.Some.Contains("'Country' is mandatory"));
            Assert.That(result.Read(), Is.False);
        }

        [Test]
        public void RangeParameterFromStringKeepsRowsWithinBounds()
        {
            IExportServiceExecutor executor = Connect().FindService("Orders").GetExecutor();
            executor.AddOutputColumn("Customer");
            executor.SetParameterValue("Country", "DE");
            // The bounds come as strings. The DE amounts 10.50, 99.00 and 42.25 leave Adler and
            // Chef between 10 and 50, and Customer descending gives Chef, Adler.
            executor.SetParameterValueFromString("AmountRange", "10", "50");
            executor.SetColumnSorting("Customer", ColumnSortingOrder.Descending);
            List<string> customers = new List<string>();
            using (DbDataReader reader = executor.Execute())
            {
                while (reader.Read()) customers.Add(reader.GetString(0));
            }
            Assert.That(customers, Is.EqualTo(new[] { "Chef", "Adler" }));
        }

        [Test]
        public void HierarchyLookupNodesFilterRows()
        {
            IExportService service = Connect().FindService("Sales/Customers");
            Assert.That(service.Parent.UniqueName, Is.EqualTo("Sales"));
            IExportServiceParameter area = service.FindParameter("Area");
            Assert.That(area.HasLookups, Is.True);

            IHierarchy countries = area.LookupDimension.Hierarchies["Countries"];
            // DE is found from the hierarchy although it sits under EU, an unknown name gives
            // null, and EU has the two children DE and FR.
            IHierarchyNode germany = countries.FindNode("DE");
            Assert.That(germany.Parent.UniqueName, Is.EqualTo("EU"));
            Assert.That(germany.Parent.Nodes.Count, Is.EqualTo(2));
            Assert.That(countries.FindNode("XX"), Is.Null);

            IExportServiceExecutor executor = service.GetExecutor();
            executor.AddAllOutputColumns();
            // EU's node collection becomes the IN list, so only the DE and FR rows remain, with DE
            // ordered before FR.
            executor.SetParameterValue("Area", germany.Parent.Nodes);
            List<string> rows = new List<string>();
            using (DbDataReader reader = executor.Execute())
            {
                // no sorting given: the column's preset order (Country ascending)
                while (reader.Read()) rows.Add(reader.GetString(0) + "/" + reader.GetString(1));
            }
            Assert.That(rows, Is.EqualTo(new[] { "Adler/DE", "Dupont/FR" }));
        }

        [Test]
        public void LookupValuesListReportValuesAndShortcuts()
        {
            IExportService service = Connect().FindService("Customers");
            ILookupValues countries = service.FindParameter("Country").LookupValues;
            Assert.That(countries.SourceType, Is.EqualTo(LookupValueSource.ExportService));
            // The values match the four Country values in the rows of Customers, the service named
            // as the source; EquivalentTo ignores order.
            Assert.That(countries.Select(v => v.TextValue), Is.EquivalentTo(new[] { "DE", "FR", "AT", "US" }));

            IExportServiceParameter market = service.FindParameter("Market");
            Assert.That(market.HasShortcutValue, Is.True);
            IShortcut home = (IShortcut)market.LookupValues[0];
            Assert.That(home.Description, Is.EqualTo("Home market"));

            IExportServiceExecutor executor = service.GetExecutor();
            executor.AddOutputColumn("Customer");
            // The shortcut's name resolves to its value DE, which only Adler has.
            executor.SetParameterValue("Market", home.UniqueName);
            List<string> customers = new List<string>();
            using (DbDataReader reader = executor.Execute())
            {
                while (reader.Read()) customers.Add(reader.GetString(0));
            }
            Assert.That(customers, Is.EqualTo(new[] { "Adler" }));
        }

        [Test]
        public void CascadingParameterTwoLevelsDownIsFound()
        {
            // City cascades from Region, which cascades from Country
            IExportServiceParameter city = Connect().FindService("Customers").FindParameter("City");
            // A parameter two levels down a cascade must still be found by its own name.
            Assert.That(city, Is.Not.Null);
            Assert.That(city.UniqueName, Is.EqualTo("City"));
        }
    }
}
