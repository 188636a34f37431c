/*
 * Sends log entries through a text file sink set up in the machine configuration and reads that
 * file back to check message formatting, dropping by level, timed entries, and that creating a
 * DWCoreException writes an entry.
 */
using System.IO;
using AlnoLix.LogAPI;
using AlnoLix.Tools.Configuration;
using AlnoLix.Tools.Log;
using NUnit.Framework;

namespace AlnoLix.Tools.Tests
{
	[TestFixture]
	public class LogTests
	{
		private string _logFile;

		[OneTimeSetUp]
		public void ConfigureTextSink()
		{
			// The machine configuration's Log section: a text file, Info and more severe entries.
			IRepositoryConfiguration machine = DWCoreConfiguration.Singleton.MachineConfiguration;
			// Two and one are passed as the sink's last arguments; the file name is "TestLog" plus
			// the pool sink's file extension, as built into _logFile below.
			machine.Log.Sinks.TextFileSink = new TextFileSink("TestLog", TestEnvironment.MachineDataPath, 2, 1);
			machine.Log.Filters.Add(new Filter("Text", "test protocol", LogLevelType.Info, LogType.FileProtocol));
			machine.Save();
			LogRouter.Singleton = null;
			_logFile = Path.Combine(TestEnvironment.MachineDataPath, "TestLog" + TextPoolSink.Const_FileExtension);
		}

		private string ReadLog()
		{
			// Flushing comes first so the file holds the entries just written; a missing file
			// reads as empty, which a DoesNotContain check still passes.
			LOG.Flush();
			return File.Exists(_logFile) ? File.ReadAllText(_logFile) : string.Empty;
		}

		[Test]
		public void WriteInfo_FormatsTextAndReachesTheTextFile()
		{
			LOG.WriteInfo(17, "Loading {0} of {1}", "cube", "sales");
			// Arguments without placeholders in the message are expected in the file joined by
			// ';'.
			LOG.WriteInfo(17, "first", "second");
			LOG.WriteWarning("bob", new[] { "warned" });
			LOG.WriteError("Reading {0} failed", "cube");

			string log = ReadLog();
			StringAssert.Contains("\tInfo\t17\t", log);
			StringAssert.Contains("Loading cube of sales", log);
			StringAssert.Contains("first;second", log);
			StringAssert.Contains("Reading cube failed", log);
			// The warning must show ID 3, the machine name and the user name between tabs.
			StringAssert.Contains("\tWarning\t3\tvm\tbob\t".Replace("vm", System.Environment.MachineName), log);
		}

		[Test]
		public void WriteDebug_BelowTheFilterLevel_IsDropped()
		{
			// Debug lies below the Info level of the filter, so the text must never reach the
			// file.
			LOG.WriteDebug(18, "debug entry that the Info filter drops");

			StringAssert.DoesNotContain("debug entry that the Info filter drops", ReadLog());
		}

		[Test]
		public void WriteInfoTimed_WritesTheDurationWhenDisposed()
		{
			using (LOG.WriteInfoTimed(19, "timed step"))
			{
			}

			StringAssert.IsMatch(@"\t19\t.*duration [0-9.,E-]+ sec, timed step", ReadLog());
		}

		[Test]
		public void CoreException_IsLoggedAsError()
		{
			// Only the constructor runs; the exception is never thrown, yet its message must
			// appear in the log.
			new DWCoreException("core failure {0}", 42);

			StringAssert.Contains("core failure 42", ReadLog());
		}
	}
}
