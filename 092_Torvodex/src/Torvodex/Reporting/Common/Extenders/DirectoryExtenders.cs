/*
 * String extensions for directories: an emptiness test that looks for any file or subdirectory,
 * and a parent lookup that returns the full parent path, or null at a root.
 */
using System.IO;
using System.Linq;

namespace Torvodex.Reporting.Common.Extenders
{
    public static class DirectoryExtenders
    {
        public static bool IsEmptyDirectory(this string directory)
        {
            return !Directory.EnumerateFiles(directory).Any() && !Directory.EnumerateDirectories(directory).Any();
        }

        public static string GetParentDirectory(this string directory)
        {
            var d = new DirectoryInfo(directory);

            return d.Parent != null ? d.Parent.FullName : null;
        }
    }
}
