// Stand-in for the Windows Shell automation objects (Shell32: Shell, Folder, FolderItem, the shell
// link): a folder's items by path and, for a shortcut (.lnk) file, its target read from the file.
using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;

namespace Shell32
{
    public interface Shell
    {
        Folder NameSpace(object dir);
    }

    /// <summary>The shell object (CLSID 13709620-C279-11CE-A49E-444553540000).</summary>
    [Guid("13709620-C279-11CE-A49E-444553540000")]
    [ComVisible(true)]
    public class ShellClass : Shell
    {
        public Folder NameSpace(object dir)
        {
            // This stub handles only a folder path given as text. A Shell special-folder constant
            // given as a number becomes digit text, which is not an existing folder, so it gives
            // null, unlike Shell32, which opens that special folder.
            string path = Convert.ToString(dir);
            return Directory.Exists(path) ? new Folder(path) : null;
        }
    }

    public class Folder
    {
        private readonly string path;

        public Folder(string path)
        {
            this.path = path;
        }

        public FolderItems Items()
        {
            return new FolderItems(path);
        }
    }

    public class FolderItems
    {
        private readonly string folder;

        public FolderItems(string folder)
        {
            this.folder = folder;
        }

        /// <summary>The item of that name or full path in the folder; null where there is none.</summary>
        public FolderItem Item(object index)
        {
            // A number is taken as a file name here, unlike Shell32, where a number picks the item
            // at that index in the collection.
            string name = Convert.ToString(index);
            string full = Path.IsPathRooted(name) ? name : Path.Combine(folder, name);
            return File.Exists(full) || Directory.Exists(full) ? new FolderItem(full) : null;
        }
    }

    public class FolderItem
    {
        private readonly string path;

        public FolderItem(string path)
        {
            this.path = path;
        }

        public string Path
        {
            get { return path; }
        }

        /// <summary>The shell link where the item is a shortcut file; null otherwise.</summary>
        public object GetLink
        {
            get
            {
                string target = ShellLinkFile.ReadTarget(path);
                return target == null ? null : new ShellLinkObject(target);
            }
        }
    }

    public interface IShellLinkDual2
    {
        FolderItem Target { get; }
    }

    public class ShellLinkObject : IShellLinkDual2
    {
        private readonly string target;

        public ShellLinkObject(string target)
        {
            this.target = target;
        }

        public FolderItem Target
        {
            get { return new FolderItem(target); }
        }
    }

    /// <summary>Reads the target path out of a shell link (.lnk) file: its local base path or network path.</summary>
    internal static class ShellLinkFile
    {
        private const int HasLinkTargetIdList = 0x1;
        private const int HasLinkInfo = 0x2;

        public static string ReadTarget(string file)
        {
            byte[] data;
            try
            {
                data = File.ReadAllBytes(file);
            }
            catch (IOException)
            {
                return null;
            }
            if (data.Length < 0x4C || BitConverter.ToInt32(data, 0) != 0x4C)
            {
                return null;
            }
            int flags = BitConverter.ToInt32(data, 0x14);
            int offset = 0x4C;
            if ((flags & HasLinkTargetIdList) != 0)
            {
                offset += 2 + BitConverter.ToUInt16(data, offset);
            }
            if ((flags & HasLinkInfo) == 0 || offset + 0x1C > data.Length)
            {
                return null;
            }
            int infoFlags = BitConverter.ToInt32(data, offset + 8);
            if ((infoFlags & 0x1) != 0)
            {
                int localBase = BitConverter.ToInt32(data, offset + 0x10);
                string basePath = ReadAnsi(data, offset + localBase);
                int suffix = BitConverter.ToInt32(data, offset + 0x18);
                return basePath + ReadAnsi(data, offset + suffix);
            }
            if ((infoFlags & 0x2) != 0)
            {
                int network = offset + BitConverter.ToInt32(data, offset + 0x14);
                string share = ReadAnsi(data, network + BitConverter.ToInt32(data, network + 8));
                int suffix = BitConverter.ToInt32(data, offset + 0x18);
                string rest = ReadAnsi(data, offset + suffix);
                return rest.Length > 0 ? share + "\\" + rest : share;
            }
            return null;
        }

        private static string ReadAnsi(byte[] data, int start)
        {
            int end = start;
            while (end < data.Length && data[end] != 0)
            {
                end++;
            }
            return Encoding.Default.GetString(data, start, end - start);
        }
    }
}
