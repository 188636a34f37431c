/*
 * Adds a second instance name, AGORANOSETUP, under the Instance Names key with no Setup key behind
 * it, runs the install, and checks that the AgoraV20 extension still reaches the config of the
 * instance SetUp registered.
 */
using System.IO;
using System.Xml;
using Microsoft.Win32;
using NUnit.Framework;

namespace DataProviderConfigTool.Tests
{
    /// <summary>A report-server instance without a Setup key, beside the one that SetUp registers.</summary>
    public partial class UpdateConfigTests
    {
        [Test]
        public void AnRSInstanceWithoutASetupKeyDoesNotStopTheOthers()
        {
            using (RegistryKey k = Registry.LocalMachine.CreateSubKey(InstanceKey)) k.SetValue("AGORANOSETUP", "MSRS.AGORANOSETUP");
            try
            {
                Run("true");
            }
            finally
            {
                // The extra value is removed in finally, so a failing Run cannot leave it for
                // later tests; passing false means no exception if it is already gone.
                using (RegistryKey k = Registry.LocalMachine.CreateSubKey(InstanceKey)) k.DeleteValue("AGORANOSETUP", false);
            }
            XmlDocument doc = new XmlDocument();
            doc.Load(Path.Combine(root, "ReportServer", "rsreportserver.config"));
            Assert.IsNotNull(doc.SelectSingleNode("//Data/Extension[@Name='AgoraV20']"));
        }
    }
}
