// Stand-in for Xceed's FileSystem library (a commercial component that can't be had): files and
// folders that Xceed's Zip archive copies between; here the disk files that 028's Executive
// handler names. Paths may use backslashes.
using System.IO;

namespace Xceed.FileSystem
{
	public abstract class AbstractFile
	{
		public abstract bool Exists { get; }
		public abstract Stream OpenRead();
		public abstract Stream CreateWrite();

		/// <summary>Copies the file's bytes into the destination file.</summary>
		public void CopyTo(AbstractFile destination, bool replaceExistingFiles)
		{
			if (destination.Exists && !replaceExistingFiles)
				throw new IOException("The destination file already exists");
			using (Stream source = OpenRead())
			using (Stream target = destination.CreateWrite())
				source.CopyTo(target);
		}
	}

	public abstract class AbstractFolder
	{
		public abstract AbstractFolder GetFolder(string path);
		public abstract AbstractFile GetFile(string name);
	}

	public class DiskFile : AbstractFile
	{
		private readonly string _path;

		public DiskFile(string path)
		{
			_path = path.Replace('\\', Path.DirectorySeparatorChar);
		}

		public string FullName
		{
			get { return _path; }
		}

		public override bool Exists
		{
			get { return File.Exists(_path); }
		}

		public override Stream OpenRead()
		{
			return File.OpenRead(_path);
		}

		public override Stream CreateWrite()
		{
			string folder = Path.GetDirectoryName(_path);
			if (folder.Length > 0)
				Directory.CreateDirectory(folder);
			return File.Create(_path);
		}
	}
}
