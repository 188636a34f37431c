namespace LansaRio.Common.Util.Io
{
	/// <summary>
	/// Decides whether FileUtil.FindFiles takes a file.
	/// </summary>
	public delegate bool FileFilterMethod(System.IO.FileInfo file);
}
