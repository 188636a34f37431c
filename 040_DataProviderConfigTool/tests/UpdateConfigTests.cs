/*
 * Tests a separate config tool end to end. Each test gets a fresh temp folder holding a minimal
 * rsreportserver.config with only the SQL extension, and a registry entry mapping instance
 * AGORATEST to MSRS.AGORATEST, whose Setup key's SQLPath points at that folder. Run starts the
 * tool under mono with true or false as its first argument and waits for it. The tests then judge
 * the result by reading the config back. TearDown removes the registry value, the instance subtree
 * and the folder, so tests in either part of this partial class start from the same state.
 */
using System.Diagnostics;
using System.IO;
using System.Xml;
using Microsoft.Win32;
using NUnit.Framework;

namespace DataProviderConfigTool.Tests
{
    /// <summary>
    /// Runs the tool as its installer does, against a report server folder that the registry
    /// (Mono's registry store) points at.
    /// </summary>
    [TestFixture]
    public partial class UpdateConfigTests
    {
        /// <summary>
        /// Each value under this key maps an instance name to the key name below which that
        /// instance's Setup key sits; SetUp and the other partial test both add values here.
        /// </summary>
        const string InstanceKey = "SOFTWARE\\Microsoft\\Microsoft SQL Server\\Instance Names\\RS";
        const string SetupKey = "SOFTWARE\\Microsoft\\Microsoft SQL Server\\MSRS.AGORATEST\\Setup";
        string root;

        [SetUp]
        public void SetUp()
        {
            // A random folder per test keeps runs from seeing each other's config or log.
            root = Path.Combine(Path.GetTempPath(), "agora-rs-" + Path.GetRandomFileName());
            Directory.CreateDirectory(Path.Combine(root, "ReportServer", "bin"));
            File.WriteAllText(Path.Combine(root, "ReportServer", "rsreportserver.config"),
                "<Configuration><Extensions><Data><Extension Name=\"SQL\" Type=\"Sql\"/></Data></Extensions></Configuration>");
            using (RegistryKey k = Registry.LocalMachine.CreateSubKey(InstanceKey)) k.SetValue("AGORATEST", "MSRS.AGORATEST");
            using (RegistryKey k = Registry.LocalMachine.CreateSubKey(SetupKey)) k.SetValue("SQLPath", root + "/");
        }

        [TearDown]
        public void TearDown()
        {
            using (RegistryKey k = Registry.LocalMachine.CreateSubKey(InstanceKey)) k.DeleteValue("AGORATEST", false);
            // The whole MSRS.AGORATEST tree goes, Setup included; false avoids an exception if it
            // is already missing.
            Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\\Microsoft\\Microsoft SQL Server\\MSRS.AGORATEST", false);
            Directory.Delete(root, true);
        }

        [Test]
        public void InstallAddsTheExtensionAndUninstallRemovesIt()
        {
            string config = Path.Combine(root, "ReportServer", "rsreportserver.config");
            Run("true");
            XmlDocument doc = new XmlDocument();
            doc.Load(config);
            XmlNode ext = doc.SelectSingleNode("//Data/Extension[@Name='AgoraV20']");
            Assert.IsNotNull(ext, File.ReadAllText(config));
            Assert.AreEqual("Agora.DataProvider.V20.LsAgConnection20, Agora.DataProvider.V20", ext.Attributes["Type"].Value);
            // The tool also writes configLog.txt at the root folder it was given.
            StringAssert.Contains("Log started", File.ReadAllText(Path.Combine(root, "configLog.txt")));

            Run("false");
            doc.Load(config);
            Assert.IsNull(doc.SelectSingleNode("//Data/Extension[@Name='AgoraV20']"));
            // Uninstall must take out only AgoraV20 and leave the SQL extension from SetUp in
            // place.
            Assert.IsNotNull(doc.SelectSingleNode("//Data/Extension[@Name='SQL']"));
        }

        void Run(string install)
        {
            string exe = Path.Combine(TestContext.CurrentContext.TestDirectory, "DataProviderConfigTool.exe");
            ProcessStartInfo psi = new ProcessStartInfo("mono",
                "\"" + exe + "\" " + install + " AgoraV20 \"Agora.DataProvider.V20.LsAgConnection20, Agora.DataProvider.V20\" dwf img \"" + root + "\" pkt 1.0.0.0");
            psi.UseShellExecute = false;
            // MONO_IOMAP=all lets Mono translate backslashes and match file names without regard
            // to case, for Windows-style paths.
            psi.EnvironmentVariables["MONO_IOMAP"] = "all";
            using (Process p = Process.Start(psi))
            {
                // WaitForExit returns false after 60 seconds; the exit code is not checked, only
                // the files the tool leaves behind.
                Assert.IsTrue(p.WaitForExit(60000), "the tool did not finish");
            }
        }
    }
}
