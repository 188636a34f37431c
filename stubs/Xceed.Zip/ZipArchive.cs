// Stand-in for Xceed's Zip library (a commercial component that can't be had): a zip archive read
// as a folder of files, with the archive's decryption password; the zip format is handed on to
// DotNetZip. Only reading, which is what 028's Executive handler does.
using System;
using System.IO;
using Ionic.Zip;
using Xceed.FileSystem;

namespace Xceed.Zip
{
	public class Licenser
	{
		/// <summary>The component's licence key, which the callers set before use.</summary>
		public static string LicenseKey { get; set; }
	}

	public class ZipArchive : AbstractFolder
	{
		private readonly ZipFile _zip;

		public ZipArchive(AbstractFile zipFile)
		{
			MemoryStream data = new MemoryStream();
			using (Stream stream = zipFile.OpenRead())
				stream.CopyTo(data);
			data.Position = 0;
			_zip = ZipFile.Read(data);
			DefaultDecryptionPassword = "";
		}

		public string DefaultDecryptionPassword { get; set; }

		public AbstractFolder RootFolder
		{
			get { return new ZippedFolder(this, ""); }
		}

		public override AbstractFolder GetFolder(string path)
		{
			return RootFolder.GetFolder(path);
		}

		public override AbstractFile GetFile(string name)
		{
			return RootFolder.GetFile(name);
		}

		internal ZipEntry Find(string path)
		{
			foreach (ZipEntry entry in _zip)
				if (!entry.IsDirectory && string.Equals(entry.FileName.TrimStart('/'), path, StringComparison.OrdinalIgnoreCase))
					return entry;
			return null;
		}
	}

	public class ZippedFolder : AbstractFolder
	{
		private readonly ZipArchive _archive;
		private readonly string _path;

		internal ZippedFolder(ZipArchive archive, string path)
		{
			_archive = archive;
			_path = path;
		}

		public override AbstractFolder GetFolder(string path)
		{
			return new ZippedFolder(_archive, _path + path.Replace('\\', '/').Trim('/') + "/");
		}

		public override AbstractFile GetFile(string name)
		{
			return new ZippedFile(_archive, _path + name.Replace('\\', '/'));
		}
	}

	public class ZippedFile : AbstractFile
	{
		private readonly ZipArchive _archive;
		private readonly string _path;

		internal ZippedFile(ZipArchive archive, string path)
		{
			_archive = archive;
			_path = path;
		}

		public override bool Exists
		{
			get { return _archive.Find(_path) != null; }
		}

		public override Stream OpenRead()
		{
			ZipEntry entry = _archive.Find(_path);
			if (entry == null)
				throw new FileNotFoundException("The file is not in the archive", _path);
			MemoryStream data = new MemoryStream();
			entry.ExtractWithPassword(data, _archive.DefaultDecryptionPassword.Length > 0 ? _archive.DefaultDecryptionPassword : null);
			data.Position = 0;
			return data;
		}

		public override Stream CreateWrite()
		{
			throw new NotSupportedException("The archive is read only");
		}
	}
}
