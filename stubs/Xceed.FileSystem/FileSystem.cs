// Stand-in for Xceed.FileSystem: files and folders on disk, and the folder base that an archive
// (Xceed.Zip's ZipArchive) derives from, so that a file copies or moves into it or out of it.
// Paths may use backslashes.
using System;
using System.IO;
using System.Linq;

namespace Xceed.FileSystem
{
    public abstract class FileSystemItem
    {
        public abstract string Name { get; }
        public abstract string FullName { get; }
        public abstract bool Exists { get; }
        public abstract void Create();
        public abstract void Delete();
    }

    public abstract class AbstractFile : FileSystemItem
    {
        public abstract byte[] ReadAllBytes();

        /// <summary>Copies to another file; an existing target is replaced only with overwrite.</summary>
        public AbstractFile CopyTo(AbstractFile destination, bool overwrite)
        {
            if (destination.Exists && !overwrite) throw new IOException("The file " + destination.FullName + " already exists.");
            ((DiskFile)destination).WriteAllBytes(ReadAllBytes());
            return destination;
        }

        /// <summary>Copies into a folder (or archive) under this file's name.</summary>
        public AbstractFile CopyTo(AbstractFolder destination, bool overwrite)
        {
            return destination.Receive(Name, ReadAllBytes(), overwrite);
        }

        public AbstractFile MoveTo(AbstractFolder destination, bool overwrite)
        {
            var Result = CopyTo(destination, overwrite);
            Delete();
            return Result;
        }
    }

    public abstract class AbstractFolder : FileSystemItem
    {
        public abstract AbstractFile GetFile(string name);
        public abstract AbstractFolder GetFolder(string path);
        public abstract AbstractFile[] GetFiles(bool recursive);

        /// <summary>Stores data as the file at relativeName inside this folder.</summary>
        protected internal abstract AbstractFile Receive(string relativeName, byte[] data, bool overwrite);

        /// <summary>The path of one of this folder's files relative to the folder.</summary>
        protected internal abstract string RelativeName(AbstractFile file);

        public void CopyFilesTo(AbstractFolder destination, bool recursive, bool overwrite)
        {
            foreach (var File in GetFiles(recursive))
                destination.Receive(RelativeName(File), File.ReadAllBytes(), overwrite);
        }

        public void MoveFilesTo(AbstractFolder destination, bool recursive, bool overwrite)
        {
            foreach (var File in GetFiles(recursive))
            {
                destination.Receive(RelativeName(File), File.ReadAllBytes(), overwrite);
                File.Delete();
            }
        }
    }

    public class DiskFile : AbstractFile
    {
        private readonly string _Path;
        public DiskFile(string fullName) { _Path = Path.GetFullPath(fullName.Replace('\\', Path.DirectorySeparatorChar)); }
        public override string Name { get { return Path.GetFileName(_Path); } }
        public override string FullName { get { return _Path; } }
        public override bool Exists { get { return File.Exists(_Path); } }
        public override void Create() { File.WriteAllBytes(_Path, new byte[0]); }
        public override void Delete() { File.Delete(_Path); }
        public override byte[] ReadAllBytes() { return File.ReadAllBytes(_Path); }
        internal void WriteAllBytes(byte[] data)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(_Path));
            File.WriteAllBytes(_Path, data);
        }
    }

    public class DiskFolder : AbstractFolder
    {
        private readonly string _Path;
        public DiskFolder(string fullName) { _Path = Path.GetFullPath(fullName.Replace('\\', Path.DirectorySeparatorChar)).TrimEnd(Path.DirectorySeparatorChar); }
        public override string Name { get { return Path.GetFileName(_Path); } }
        public override string FullName { get { return _Path; } }
        public override bool Exists { get { return Directory.Exists(_Path); } }
        public override void Create() { Directory.CreateDirectory(_Path); }
        public override void Delete() { Directory.Delete(_Path, true); }

        public override AbstractFile GetFile(string name) { return new DiskFile(Path.Combine(_Path, name)); }
        public override AbstractFolder GetFolder(string path) { return new DiskFolder(Path.Combine(_Path, path)); }

        public override AbstractFile[] GetFiles(bool recursive)
        {
            if (!Exists) return new AbstractFile[0];
            return Directory.GetFiles(_Path, "*", recursive ? SearchOption.AllDirectories : SearchOption.TopDirectoryOnly)
                .Select(f => (AbstractFile)new DiskFile(f)).ToArray();
        }

        protected internal override AbstractFile Receive(string relativeName, byte[] data, bool overwrite)
        {
            var Target = new DiskFile(Path.Combine(_Path, relativeName.Replace('/', Path.DirectorySeparatorChar)));
            if (Target.Exists && !overwrite) throw new IOException("The file " + Target.FullName + " already exists.");
            Directory.CreateDirectory(Path.GetDirectoryName(Target.FullName));
            Target.WriteAllBytes(data);
            return Target;
        }

        protected internal override string RelativeName(AbstractFile file)
        {
            return file.FullName.Substring(_Path.Length).TrimStart(Path.DirectorySeparatorChar);
        }
    }
}
