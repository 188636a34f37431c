using System;
using System.IO;

namespace Torvodex.Common.Tools
{
	/// <summary>
	/// Folders where the configuration and log files of the program are kept.
	/// </summary>
	public static class ConfigFileManager
	{
		private const string ProductFolder = "TORVODEX AG";

		/// <summary>
		/// Setting (environment variable) that puts the machine data folder elsewhere.
		/// </summary>
		public const string MachineDataPathVariable = "TORVODEX_MACHINE_DATA_PATH";

		/// <summary>
		/// Data folder shared by all users of this computer (CommonApplicationData\TORVODEX AG),
		/// unless the setting names another one.
		/// </summary>
		public static string MachineDataPath
		{
			get
			{
				string path = Environment.GetEnvironmentVariable(MachineDataPathVariable);
				return string.IsNullOrEmpty(path)
					? Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), ProductFolder)
					: path;
			}
		}
	}
}
