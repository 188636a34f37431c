/*
 * Tests the sign-on wrapper when no security service is configured, and when Global.config names a
 * plugin folder that lacks the client libraries. Both tests skip when the configuration folder
 * already exists, so they never run against an installed service or remove its files. In each case
 * the wrapper reports LOGON_ERR through getResult.
 */
using System;
using System.IO;
using Agora.GlobalSecurity.Authentication;
using NUnit.Framework;

namespace Agora.GlobalSecurity.Authentication.Tests
{
    /// <summary>
    /// The sign-on wrapper finds the security service through Global.config in the machine-wide
    /// data folder (MONO_IOMAP=all lets its backslash paths stand).
    /// </summary>
    [TestFixture]
    public class AuthenticationTests
    {
        string configDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "LansaRio", "Security");

        [Test]
        public void WithoutTheServiceEveryQueryReportsAnError()
        {
            // Assume makes the test inconclusive rather than failing when the folder exists.
            Assume.That(Directory.Exists(configDir), Is.False, "a security service is installed here");
            Authentication auth = new Authentication();
            Assert.IsFalse(auth.usingGlobalSecurity());
            Assert.AreEqual("", auth.getServerID());
            Assert.AreEqual((int)RETURNSTATE.LOGON_ERR, auth.getResult());
        }

        [Test]
        public void AConfiguredPluginFolderWithoutTheClientLibrariesIsAnError()
        {
            Assume.That(Directory.Exists(configDir), Is.False, "a security service is installed here");
            // A fresh, empty temporary folder, so the client libraries cannot be found in it.
            string plugins = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(plugins);
            Directory.CreateDirectory(configDir);
            try
            {
                // The folder path is written with a trailing backslash.
                File.WriteAllText(Path.Combine(configDir, "Global.config"), "<config><plugindir>" + plugins + "\\</plugindir></config>");
                Authentication auth = new Authentication();
                Assert.IsTrue(auth.usingGlobalSecurity());
                Assert.AreEqual("", auth.getVisionUser(true));
                Assert.AreEqual((int)RETURNSTATE.LOGON_ERR, auth.getResult());
            }
            finally
            {
                // Removes the folder above Security, and with it the config just written.
                Directory.Delete(Path.GetDirectoryName(configDir), true);
                Directory.Delete(plugins, true);
            }
        }
    }
}
