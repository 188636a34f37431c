// Stand-in for a SharePoint server's document store: the documents of the libraries that the
// appSettings key "SharePoint.Lists" names, kept as files under "SharePoint.StoreDirectory", with
// each document's version history and check-out state kept beside them under "_meta".
using System;
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using System.Web;

namespace SharePointServices
{
    public enum Versioning { None, Major, MajorOrMinor }

    public static class Store
    {
        public static string Root
        {
            get
            {
                string dir = ConfigurationManager.AppSettings["SharePoint.StoreDirectory"] ?? "App_Data/store";
                return Path.IsPathRooted(dir) ? dir : Path.Combine(HttpRuntime.AppDomainAppPath, dir);
            }
        }

        public static Dictionary<string, Versioning> Lists()
        {
            Dictionary<string, Versioning> lists = new Dictionary<string, Versioning>(StringComparer.OrdinalIgnoreCase);
            foreach (string pair in (ConfigurationManager.AppSettings["SharePoint.Lists"] ?? string.Empty).Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
            {
                int eq = pair.IndexOf('=');
                if (eq > 0) lists[pair.Substring(0, eq).Trim()] = (Versioning)Enum.Parse(typeof(Versioning), pair.Substring(eq + 1).Trim(), true);
            }
            return lists;
        }

        /// <summary>The path of a document inside the store, from its absolute or server-relative URL.</summary>
        public static string RelativePath(string url)
        {
            Uri uri;
            string path = Uri.TryCreate(url, UriKind.Absolute, out uri) ? uri.AbsolutePath : url;
            path = Uri.UnescapeDataString(path).Trim('/');
            foreach (string part in path.Split('/'))
                if (part.Length == 0 || part == "." || part == ".." || part == "_meta")
                    throw new ArgumentException("The URL does not name a document of this site: " + url);
            return path;
        }

        public static string ListOf(string relativePath)
        {
            return relativePath.Split('/')[0];
        }

        public static string FilePath(string relativePath)
        {
            return Path.Combine(Root, relativePath.Replace('/', Path.DirectorySeparatorChar));
        }

        private static string MetaPath(string relativePath, string kind)
        {
            return Path.Combine(Root, "_meta", kind, relativePath.Replace('/', Path.DirectorySeparatorChar));
        }

        /// <summary>The versions of a document, oldest first; the last one is the current one.</summary>
        public static List<string> Versions(string relativePath)
        {
            string file = MetaPath(relativePath, "versions");
            return File.Exists(file) ? new List<string>(File.ReadAllLines(file)) : new List<string>();
        }

        public static void SaveVersions(string relativePath, List<string> versions)
        {
            string file = MetaPath(relativePath, "versions");
            Directory.CreateDirectory(Path.GetDirectoryName(file));
            File.WriteAllLines(file, versions.ToArray());
        }

        public static bool IsCheckedOut(string relativePath)
        {
            return File.Exists(MetaPath(relativePath, "checkouts"));
        }

        public static void SetCheckedOut(string relativePath, bool checkedOut)
        {
            string file = MetaPath(relativePath, "checkouts");
            if (checkedOut)
            {
                Directory.CreateDirectory(Path.GetDirectoryName(file));
                // Only the time is written, not who checked the document out, so any caller can
                // later check it in or undo the check-out, whereas SharePoint ties a check-out to
                // the user who made it.
                File.WriteAllText(file, DateTime.Now.ToString("s"));
            }
            else if (File.Exists(file))
            {
                File.Delete(file);
            }
        }

        /// <summary>"1.2" gives 1 and 2.</summary>
        public static void Split(string version, out int major, out int minor)
        {
            string[] parts = version.Split('.');
            major = int.Parse(parts[0]);
            minor = int.Parse(parts[1]);
        }
    }
}
