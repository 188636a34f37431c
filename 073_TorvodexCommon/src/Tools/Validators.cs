using System.IO;

namespace Torvodex.Common.Tools
{
	/// <summary>
	/// Checks of names and paths typed by the user.
	/// </summary>
	public static class Validators
	{
		public static bool IsValidFileName(string fileName)
		{
			return !string.IsNullOrEmpty(fileName) && fileName.Trim().Length > 0 && fileName.IndexOfAny(Path.GetInvalidFileNameChars()) < 0;
		}

		public static bool IsValidAbsolutePath(string path)
		{
			return !string.IsNullOrEmpty(path) && path.IndexOfAny(Path.GetInvalidPathChars()) < 0 && Path.IsPathRooted(path);
		}
	}
}
