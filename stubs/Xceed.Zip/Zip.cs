// Stand-in for Xceed.Zip: a zip archive on disk that files copy or move into (encrypted with
// DefaultEncryptionPassword when set) and out of, its folders, and the one-call QuickZip. The zip work is
// handed on to DotNetZip (Ionic.Zip).
using System.IO;
using System.Linq;
using Ionic.Zip;
using Xceed.FileSystem;

namespace Xceed.Zip
{
    public class ZipArchive : AbstractFolder
    {
        private readonly AbstractFile _File;

        public ZipArchive(AbstractFile zipFile) { _File = zipFile; }

        public string DefaultEncryptionPassword { get; set; } = "";
        public string DefaultDecryptionPassword { get; set; } = "";

        public override string Name { get { return _File.Name; } }
        public override string FullName { get { return _File.FullName; } }
        public override bool Exists { get { return _File.Exists; } }
        public override void Create() { using (var Zip = new ZipFile()) Zip.Save(_File.FullName); }
        public override void Delete() { _File.Delete(); }

        private ZipFile Open()
        {
            return _File.Exists && new FileInfo(_File.FullName).Length > 0 ? ZipFile.Read(_File.FullName) : new ZipFile();
        }

        public override AbstractFile GetFile(string name) { return new ZippedFile(this, name.Replace('\\', '/')); }
        public override AbstractFolder GetFolder(string path) { return new ZippedFolder(this, path.Replace('\\', '/').Trim('/') + "/"); }
        public AbstractFolder RootFolder { get { return this; } }

        public override AbstractFile[] GetFiles(bool recursive)
        {
            if (!Exists) return new AbstractFile[0];
            using (var Zip = Open())
                return Zip.Entries.Where(e => !e.IsDirectory && (recursive || !e.FileName.Contains("/")))
                    .Select(e => (AbstractFile)new ZippedFile(this, e.FileName)).ToArray();
        }

        protected override AbstractFile Receive(string relativeName, byte[] data, bool overwrite)
        {
            string EntryName = relativeName.Replace('\\', '/');
            using (var Zip = Open())
            {
                if (Zip.ContainsEntry(EntryName))
                {
                    if (!overwrite) throw new IOException("The file " + EntryName + " already exists in " + Name + ".");
                    Zip.RemoveEntry(EntryName);
                }
                Zip.Password = string.IsNullOrEmpty(DefaultEncryptionPassword) ? null : DefaultEncryptionPassword;
                Zip.AddEntry(EntryName, data);
                Zip.Save(_File.FullName);
            }
            return new ZippedFile(this, EntryName);
        }

        protected override string RelativeName(AbstractFile file) { return ((ZippedFile)file).FullName; }

        internal AbstractFile Store(string entryName, byte[] data, bool overwrite) { return Receive(entryName, data, overwrite); }

        internal bool Contains(string entryName)
        {
            if (!Exists) return false;
            using (var Zip = Open()) return Zip.ContainsEntry(entryName);
        }

        internal byte[] Extract(string entryName)
        {
            using (var Zip = Open())
            using (var Output = new MemoryStream())
            {
                var Entry = Zip[entryName];
                if (Entry == null) throw new FileNotFoundException("The file " + entryName + " is not in " + Name + ".");
                if (Entry.UsesEncryption) Entry.ExtractWithPassword(Output, DefaultDecryptionPassword);
                else Entry.Extract(Output);
                return Output.ToArray();
            }
        }

        internal void Remove(string entryName)
        {
            using (var Zip = Open())
            {
                Zip.RemoveEntry(entryName);
                Zip.Save(_File.FullName);
            }
        }
    }

    /// <summary>A file inside a ZipArchive; FullName is its path in the archive.</summary>
    public class ZippedFile : AbstractFile
    {
        private readonly ZipArchive _Archive;
        private readonly string _EntryName;

        internal ZippedFile(ZipArchive archive, string entryName) { _Archive = archive; _EntryName = entryName; }

        public override string Name { get { return _EntryName.Substring(_EntryName.LastIndexOf('/') + 1); } }
        public override string FullName { get { return _EntryName; } }
        public override bool Exists { get { return _Archive.Contains(_EntryName); } }
        public override void Create() { throw new IOException("An empty entry is not made in an archive."); }
        public override void Delete() { _Archive.Remove(_EntryName); }
        public override byte[] ReadAllBytes() { return _Archive.Extract(_EntryName); }
    }

    /// <summary>A folder inside a ZipArchive: the entries whose paths start with its own.</summary>
    public class ZippedFolder : AbstractFolder
    {
        private readonly ZipArchive _Archive;
        private readonly string _Prefix;

        internal ZippedFolder(ZipArchive archive, string prefix) { _Archive = archive; _Prefix = prefix; }

        public override string Name { get { return _Prefix.TrimEnd('/').Substring(_Prefix.TrimEnd('/').LastIndexOf('/') + 1); } }
        public override string FullName { get { return _Prefix; } }
        public override bool Exists { get { return GetFiles(true).Length > 0; } }
        public override void Create() { }
        public override void Delete() { foreach (var File in GetFiles(true)) File.Delete(); }
        public override AbstractFile GetFile(string name) { return _Archive.GetFile(_Prefix + name); }
        public override AbstractFolder GetFolder(string path) { return _Archive.GetFolder(_Prefix + path); }

        public override AbstractFile[] GetFiles(bool recursive)
        {
            return _Archive.GetFiles(true).Where(f => f.FullName.StartsWith(_Prefix, System.StringComparison.OrdinalIgnoreCase)
                && (recursive || !f.FullName.Substring(_Prefix.Length).Contains("/"))).ToArray();
        }

        protected override AbstractFile Receive(string relativeName, byte[] data, bool overwrite) { return _Archive.Store(_Prefix + relativeName, data, overwrite); }
        protected override string RelativeName(AbstractFile file) { return file.FullName.Substring(_Prefix.Length); }
    }

    public static class QuickZip
    {
        /// <summary>Zips the files, by their names, into zipFileName.</summary>
        public static void Zip(string zipFileName, string password, bool overwriteFiles, bool recursive, bool preservePaths, params string[] filesToZip)
        {
            var Archive = new ZipArchive(new DiskFile(zipFileName)) { DefaultEncryptionPassword = password };
            // Each name is taken as one file path and is stored under its bare file name at the
            // archive's root. A wildcard is not expanded as it is in Xceed's QuickZip, and
            // recursive and preservePaths are ignored, so no folder structure is kept.
            foreach (var Name in filesToZip)
                new DiskFile(Name).CopyTo(Archive, overwriteFiles);
        }

        /// <summary>Unzips the named entries (all when none is named) into destinationFolder.</summary>
        public static void Unzip(string zipFileName, string destinationFolder, string password, bool restoreFolders, bool createMissingFolders, bool overwriteExistingFiles, params string[] filesToUnzip)
        {
            var Target = new DiskFolder(destinationFolder);
            if (!Target.Exists)
            {
                if (!createMissingFolders) throw new DirectoryNotFoundException(destinationFolder);
                Target.Create();
            }
            var Archive = new ZipArchive(new DiskFile(zipFileName)) { DefaultDecryptionPassword = password };
            foreach (var File in Archive.GetFiles(true))
            {
                // Names are matched whole and case-insensitively against each entry's file name,
                // with no wildcards as in Xceed. The copy uses that bare name, so restoreFolders
                // is ignored and files from different folders of the archive land side by side in
                // destinationFolder. There a later file with the same name fails, or replaces the
                // earlier one when overwriteExistingFiles is set.
                if (filesToUnzip != null && filesToUnzip.Length > 0 && !filesToUnzip.Any(f => string.Equals(f, File.Name, System.StringComparison.OrdinalIgnoreCase))) continue;
                File.CopyTo(Target, overwriteExistingFiles);
            }
        }
    }
}
