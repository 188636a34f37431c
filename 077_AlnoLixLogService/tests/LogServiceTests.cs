using System;
using System.Diagnostics;
using Process = System.Diagnostics.Process;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using AlnoLix.LogAPI;
using AlnoLix.Tools.Configuration;
using AlnoLix.Tools.Log;
using NUnit.Framework;
using Torvodex.Common.Tools;

namespace AlnoLix.Log.Service.Tests
{
	/// <summary>
	/// Starts the log service with mono-service on a machine configuration in a temporary folder
	/// (listening on 127.0.0.1) and logs to it through LOG.
	/// </summary>
	[TestFixture]
	public class LogServiceTests
	{
		private string _folder;
		private int _port;
		private Process _service;

		[OneTimeSetUp]
		public void StartService()
		{
			_folder = Path.Combine(Path.GetTempPath(), "alnolix-logservice-tests-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(_folder);
			Environment.SetEnvironmentVariable(ConfigFileManager.MachineDataPathVariable, _folder);
			Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(_folder, "user"));

			var listener = new TcpListener(IPAddress.Loopback, 0);
			listener.Start();
			_port = ((IPEndPoint)listener.LocalEndpoint).Port;
			listener.Stop();

			// The service writes everything it receives to ServiceLog.txt; this process sends its
			// Info entries to the service, whose computer name the setting points here.
			IRepositoryConfiguration machine = DWCoreConfiguration.Singleton.MachineConfiguration;
			machine.LogService.ListeningPort = _port;
			machine.LogService.LogServiceSinks.TextFileSink = new TextFileSink("ServiceLog", _folder, 2, 1);
			machine.LogService.Filters.Add(new Filter("Received", "all received entries", LogLevelType.Debug, LogType.FileProtocol));
			machine.Log.Sinks.LogServerSink = new LogServerSink("127.0.0.1", _port);
			machine.Log.Filters.Add(new Filter("Service", "to the log service", LogLevelType.Info, LogType.Hosting));
			machine.Save();

			_service = Start("service.lock");

			for (int i = 0; i < 150 && !Listening(); i++)
				Thread.Sleep(200);
		}

		/// <summary>Starts the service with mono-service on the machine configuration of this fixture.</summary>
		private Process Start(string lockFile)
		{
			string exe = Path.Combine(TestContext.CurrentContext.TestDirectory, "AlnoLix.LogService.exe");
			var start = new ProcessStartInfo("mono-service", string.Format("--no-daemon -l:\"{0}\" -d:\"{1}\" \"{2}\"",
				Path.Combine(_folder, lockFile), TestContext.CurrentContext.TestDirectory, exe))
			{
				UseShellExecute = false
			};
			start.EnvironmentVariables[ConfigFileManager.MachineDataPathVariable] = _folder;
			start.EnvironmentVariables["XDG_CONFIG_HOME"] = Path.Combine(_folder, "user");
			return Process.Start(start);
		}

		private bool Listening()
		{
			try
			{
				using (var client = new TcpClient())
				{
					client.Connect(IPAddress.Loopback, _port);
					return true;
				}
			}
			catch (SocketException)
			{
				return false;
			}
		}

		[OneTimeTearDown]
		public void StopService()
		{
			if (_service != null)
			{
				if (!_service.HasExited)
				{
					Process.Start("kill", "-TERM " + _service.Id).WaitForExit();
					if (!_service.WaitForExit(10000))
						_service.Kill();
				}
				_service.Dispose();
			}
			try { Directory.Delete(_folder, true); } catch (IOException) { }
		}

		[Test]
		public void LogLine_ThroughRemotingSink_ReachesTheServiceLog()
		{
			Assert.IsTrue(Listening(), "the log service does not listen on 127.0.0.1:" + _port);
			string marker = Guid.NewGuid().ToString("N");
			LogRouter.Singleton = null;

			// NUnit keeps its own context (a remote object) in the logical call context, which every
			// Remoting call would carry along; the entry is written from a thread without it, as a
			// program's thread is.
			Thread writer;
			using (ExecutionContext.SuppressFlow())
			{
				writer = new Thread(() => LOG.WriteInfo(4711, "client entry {0}", marker));
				writer.Start();
			}
			writer.Join();

			string serviceLog = Path.Combine(_folder, "ServiceLog.txt");
			string text = string.Empty;
			for (int i = 0; i < 50 && !text.Contains(marker); i++)
			{
				Thread.Sleep(200);
				if (File.Exists(serviceLog))
					text = File.ReadAllText(serviceLog);
			}
			StringAssert.Contains("\tInfo\t4711\t", text);
			StringAssert.Contains("client entry " + marker, text);
		}

		[Test]
		public void AServiceWhoseEngineCannotStart_DoesNotKeepRunning()
		{
			Assert.IsTrue(Listening(), "the log service does not listen on 127.0.0.1:" + _port);

			// A second service on the same machine configuration finds its port taken.
			using (Process second = Start("second.lock"))
			{
				bool stopped = second.WaitForExit(30000);
				if (!stopped)
					second.Kill();
				Assert.IsTrue(stopped, "the service runs on without its logging engine");
			}
		}
	}
}
