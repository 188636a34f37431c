/*
 * Sets up a private copy of the web application for tests. The constructor copies the deployable
 * files into the target folder and lets the caller edit the appSettings in its web.config. It then
 * picks a free loopback port, starts WebHost.exe under mono there, and waits until the port
 * accepts connections. Browser instances then talk to Url until Dispose stops the host process.
 * TestContext supplies the folder the host program is started from.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Xml;

namespace Dorveren.ZALVOTIA.Web.Tests
{
    /// <summary>
    /// A copy of a web folder (web.config, markup, bin) in a temp folder, with some appSettings
    /// changed, served by WebHost on 127.0.0.1 until Dispose.
    /// </summary>
    internal sealed class WebSite : IDisposable
    {
        private readonly Process _process;

        internal string Root { get; private set; }
        internal int Port { get; private set; }
        /// <summary>
        /// Url ends with a slash, so page names passed to Browser need no leading slash.
        /// </summary>
        internal string Url { get { return "http://127.0.0.1:" + Port + "/"; } }

        internal WebSite(string source, string root, Action<XmlElement> setUp)
        {
            Root = root;
            Copy(source, root);
            XmlDocument config = new XmlDocument();
            config.Load(Path.Combine(root, "web.config"));
            // setUp edits the appSettings element in place, for example through SetAppSetting, and
            // gets null if web.config has none. The file is saved before the host starts, so the
            // host reads the changed values.
            setUp((XmlElement)config.SelectSingleNode("/configuration/appSettings"));
            config.Save(Path.Combine(root, "web.config"));

            // Binding to port 0 lets the system choose a free port; the listener is stopped at
            // once so the host can bind it.
            TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            Port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();

            string host = Path.Combine(TestContext.Directory, "WebHost.exe");
            // Both paths are quoted so that a folder with spaces stays one argument.
            ProcessStartInfo start = new ProcessStartInfo("mono", "\"" + host + "\" --address 127.0.0.1 --port " + Port + " --root \"" + root + "\"")
            {
                UseShellExecute = false,
                RedirectStandardOutput = true,
                RedirectStandardError = true,
            };
            // MONO_IOMAP=all makes mono resolve file paths regardless of their letter case and
            // separator, so references written in another case still find their files.
            start.EnvironmentVariables["MONO_IOMAP"] = "all";
            _process = Process.Start(start);
            // Both output streams are redirected and read by empty handlers, which keeps the pipes
            // drained so the host cannot block on writing.
            _process.OutputDataReceived += (s, e) => { };
            _process.ErrorDataReceived += (s, e) => { };
            _process.BeginOutputReadLine();
            _process.BeginErrorReadLine();
            // Up to 100 attempts with 200 ms pauses between failures, at least 20 seconds of
            // waiting in all. The first connection that succeeds returns from the constructor.
            for (int i = 0; i < 100; i++)
            {
                try
                {
                    using (TcpClient client = new TcpClient("127.0.0.1", Port)) return;
                }
                catch (SocketException)
                {
                    Thread.Sleep(200);
                }
            }
            throw new InvalidOperationException("The web host did not start on port " + Port);
        }

        internal static void SetAppSetting(XmlElement appSettings, string key, string value)
        {
            // Reuses the add element for the key if there is one, or else appends one, so each key
            // appears once. The key is placed inside the XPath as it is and must contain no
            // apostrophe.
            XmlElement add = (XmlElement)appSettings.SelectSingleNode("add[@key='" + key + "']");
            if (add == null)
            {
                add = appSettings.OwnerDocument.CreateElement("add");
                add.SetAttribute("key", key);
                appSettings.AppendChild(add);
            }
            add.SetAttribute("value", value);
        }

        private static void Copy(string source, string target)
        {
            Directory.CreateDirectory(target);
            foreach (string file in Directory.GetFiles(source))
            {
                string ext = Path.GetExtension(file).ToLowerInvariant();
                // Only files with these extensions, compared in lower case, are copied from each
                // folder.
                if (ext == ".config" || ext == ".aspx" || ext == ".asax" || ext == ".asmx" || ext == ".dll" || ext == ".exe" || ext == ".xla")
                    File.Copy(file, Path.Combine(target, Path.GetFileName(file)));
            }
            // Only bin and _vti_bin are descended into, and the recursion applies the same
            // extension filter inside them.
            foreach (string dir in new[] { "bin", "_vti_bin" })
                if (Directory.Exists(Path.Combine(source, dir))) Copy(Path.Combine(source, dir), Path.Combine(target, dir));
        }

        public void Dispose()
        {
            try
            {
                // HasExited or Kill can throw InvalidOperationException when the process is
                // already gone, and the catch below keeps Dispose from failing then.
                if (!_process.HasExited) _process.Kill();
                // Waits up to ten seconds for the host to end so that it releases its port.
                _process.WaitForExit(10000);
            }
            catch (InvalidOperationException)
            {
            }
        }
    }

    internal static class TestContext
    {
        /// <summary>
        /// The folder of the test assembly, where WebHost.exe is looked for.
        /// </summary>
        internal static string Directory
        {
            get { return NUnit.Framework.TestContext.CurrentContext.TestDirectory; }
        }

        /// <summary>The repository root (the test assembly is in NNN_Part/tests/bin/Debug).</summary>
        internal static string RepositoryRoot
        {
            // From the Debug folder, four steps up pass bin, tests and the part folder to reach
            // the repository root.
            get { return Path.GetFullPath(Path.Combine(Directory, "..", "..", "..", "..")); }
        }
    }
}
