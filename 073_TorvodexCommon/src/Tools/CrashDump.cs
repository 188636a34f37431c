// Missing from the tree: the crash dumps of the common library (the TelteVo CrashDump control, 050,
// calls them). A dump is the core file that gdb's gcore writes of the process (Windows' dbghelp
// is not here), packed into a zip file with a text naming program, title and description.
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.IO.Compression;
using System.Text;
using Torvodex.Common.Controls;

namespace Torvodex.Common.Tools
{
	public enum DumpFileType
	{
		Mini = 0,
		Large = 1,
		Full = 2
	}

	/// <summary>One dump of a process and what is told about it.</summary>
	public class CrashDumpSetting
	{
		public string ProgramName { get; set; }
		public string Title { get; set; }
		public string Description { get; set; }
		/// <summary>The start of the zip file's name; the program name where it is not set.</summary>
		public string FileNameStart { get; set; }
		public DumpFileType DumpFileType { get; private set; }
		/// <summary>The written dump, once CreateCrashDump succeeded.</summary>
		public string DumpFile { get; private set; }

		/// <summary>Writes the dump of the process to the temp folder; false when it could not be written.</summary>
		public bool CreateCrashDump(int idProcess, DumpFileType dumpFileType)
		{
			DumpFileType = dumpFileType;
			string prefix = Path.Combine(Path.GetTempPath(), "crashdump" + Guid.NewGuid().ToString("N"));
			try
			{
				ProcessStartInfo start = new ProcessStartInfo("gcore", "-o \"" + prefix + "\" " + idProcess) { UseShellExecute = false, CreateNoWindow = true };
				using (Process gcore = Process.Start(start))
					gcore.WaitForExit();
			}
			catch (Win32Exception)
			{
				return false;
			}
			string file = prefix + "." + idProcess;
			if (!File.Exists(file)) return false;
			DumpFile = file;
			return true;
		}
	}

	public static class DumpHelper
	{
		/// <summary>Packs the dump and its description into a zip file in the folder (the temp folder where none is given), removes the dump and returns the zip file's path.</summary>
		public static string CreateDumpZipfile(CrashDumpSetting setting, string path)
		{
			if (string.IsNullOrEmpty(path)) path = Path.GetTempPath();
			Directory.CreateDirectory(path);
			string zipFile = Path.Combine(path, (setting.FileNameStart ?? setting.ProgramName) + "_" + DateTime.Now.ToString("yyyyMMdd_HHmmss") + ".zip");
			using (ZipArchive zip = ZipFile.Open(zipFile, ZipArchiveMode.Create))
			{
				zip.CreateEntryFromFile(setting.DumpFile, Path.GetFileName(setting.DumpFile));
				using (StreamWriter info = new StreamWriter(zip.CreateEntry("info.txt").Open(), Encoding.UTF8))
				{
					info.WriteLine("Program: " + setting.ProgramName);
					info.WriteLine("Title: " + setting.Title);
					info.WriteLine("Dump type: " + setting.DumpFileType);
					info.WriteLine("Created: " + DateTime.Now.ToString("u"));
					info.WriteLine();
					info.WriteLine(setting.Description);
				}
			}
			File.Delete(setting.DumpFile);
			return zipFile;
		}
	}

	/// <summary>Writes a dump when the program meets an unhandled exception; only the first activation takes effect.</summary>
	public static class CrashDumpInit
	{
		private static bool s_Active;

		/// <summary>The dump is stored in the folder without asking the user.</summary>
		public static void ActivateCrashDumpForUIApp(DumpFileType dumpType, string filePath, string dumpFileNameStart, string productName)
		{
			Activate(delegate(Exception exception)
			{
				CrashDumpSetting setting = new CrashDumpSetting { ProgramName = productName, FileNameStart = dumpFileNameStart, Title = productName, Description = Convert.ToString(exception) };
				if (setting.CreateCrashDump(Process.GetCurrentProcess().Id, dumpType))
					DumpHelper.CreateDumpZipfile(setting, filePath);
			});
		}

		/// <summary>The crash-dump wizard asks for the details and sends the dump; what it cannot send stays in the folder.</summary>
		public static void ActivateCrashDumpForServerApp(DumpFileType dumpType, string filePath, string dumpFileNameStart, string productName)
		{
			Activate(delegate(Exception exception)
			{
				using (CrashDumpWizard wizard = new CrashDumpWizard(productName, Process.GetCurrentProcess().Id, dumpType, dumpFileNameStart, Convert.ToString(exception), filePath))
					wizard.ShowDialog();
			});
		}

		private static void Activate(Action<Exception> onCrash)
		{
			if (s_Active) return;
			s_Active = true;
			AppDomain.CurrentDomain.UnhandledException += delegate(object sender, UnhandledExceptionEventArgs e)
			{
				onCrash(e.ExceptionObject as Exception);
			};
		}
	}
}
