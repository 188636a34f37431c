using System.ComponentModel;
using System.Runtime.InteropServices;

using Torvodex.Common.Tools;
using Torvodex.Common.Controls;

namespace TelteVo
{
	/// <summary>
	/// The Guid and ProgId identify the class to COM clients; changing either breaks callers that
	/// create it by these names.
	/// </summary>
	[Guid("86E5417C-F309-41b8-843D-0558D60C6EF3")]
	[ProgId("TelteVo.CrashDump")]
	[ComVisible(true)]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Description("Crash Dump")]
	public class CrashDump
	{
		/// <summary>
		/// COM activation needs a public parameterless constructor.
		/// </summary>
		public CrashDump()
		{
		}


		/// <summary>
		/// Create a single crash dump. The method returns the path of the created file if dump could be created,
		/// otherwise null
		/// Parameter path defines the path to store. if not specified, temp folder will be used
		/// </summary>
		[DispId(1610743812)]
		[Description("Create a single crash dump. The method returns the path of the created file if dump could be created, otherwise null Parameter path defines the path to store. if not specified, temp folder will be used")]
		public string CreateDumpfile(int idProcess, string progName, DumpFileType dumpFileType, string title, string description, string path)
		{
			CrashDumpSetting cds = new CrashDumpSetting();
			// The archive is built only when the dump itself succeeded; on failure nothing is
			// packed and null is returned.
			if (cds.CreateCrashDump(idProcess, (Torvodex.Common.Tools.DumpFileType)dumpFileType))
			{
				// These fields are set after the dump is taken and before packing, so they must be
				// assigned ahead of the zip call to reach the archive.
				cds.ProgramName = progName;
				cds.Title = title;
				cds.Description = description;

				//create a zip file with all files
				return DumpHelper.CreateDumpZipfile(cds, path);
			}
			return null;
		}

		/// <summary>
		/// Dispatch ids are fixed so late-bound COM callers keep finding the same members; keep
		/// them unchanged when members are added or reordered.
		/// </summary>
		[DispId(1610743813)]
		[Description("Create a single crash dump and send it via mail. The method returns the path of the created file if dump could be created nad not send, otherwise null Parameter path defines the path to store. if not specified, temp folder will be used")]
		public string CreateDumpfileUI(int idProcess, string progName, DumpFileType dumpFileType, string title, string description, string path)
		{
			CrashDumpWizard wiz = new CrashDumpWizard(progName, idProcess, (Torvodex.Common.Tools.DumpFileType)dumpFileType, title, description, path);
			// Only Abort hands back the wizard's path, so every other dialog result, including a
			// normal close, returns null.
			if (wiz.ShowDialog() == System.Windows.Forms.DialogResult.Abort)
			{
				return wiz.Path;
			}
			return null;
		}

		/// <summary>
		/// Activate crash dump functionality without using UI. The crashdump is just stored in a file
		/// Only the first attempt to add an unhandled exception handler will succeed.
		/// </summary>
		/// <param name="dumpType">The type of crashdump to save to the file</param>
		/// <param name="filepath">Physical path</param>
		/// <param name="DumpFileNameStart">Start filename</param>
		/// <param name="ProductName">Product name e.g. RM-COM</param>
		[DispId(1610743814)]
		[Description("Activate crash dump functionality without using UI. The crashdump is just stored in a file. Only the first attempt to add an unhandled exception handler will succeed.")]
		public void ActivateCrashDumpForUIApp(DumpFileType dumpType, string filepath, string DumpFileNameStart, string ProductName)
		{
			CrashDumpInit.ActivateCrashDumpForUIApp(
				(Torvodex.Common.Tools.DumpFileType)dumpType,
				filepath,
				DumpFileNameStart,
				ProductName);
		}

		/// <summary>
		/// Activate crash dump functionality using UI wizard collecting all neccessary informations
		/// If send does not work, the file will be stored.
		/// Only the first attempt to add an unhandled exception 
		/// handler will succeed.
		/// </summary>
		/// <param name="dumpType">The type of crashdump to save to the file</param>
		/// <param name="filepath">Physical path</param>
		/// <param name="DumpFileNameStart">Start filename</param>
		/// <param name="ProductName">Product name e.g. RM-COM</param>
		[DispId(1610743815)]
		[Description("Activate crash dump functionality using UI wizard collecting all neccessary informations If send does not work, the file will be stored.Only the first attempt to add an unhandled exception  handler will succeed.")]
		public void ActivateCrashDumpForServerApp(DumpFileType dumpType, string filepath, string DumpFileNameStart, string ProductName)
		{
			CrashDumpInit.ActivateCrashDumpForServerApp(
				(Torvodex.Common.Tools.DumpFileType)dumpType,
				filepath,
				DumpFileNameStart,
				ProductName);
		}
	}
}
