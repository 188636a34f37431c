// Stand-in for the BIRT file server web service (an outside server beside the BIRT web viewer): it keeps
// the report designs that the viewer runs, one folder per published report, under a root folder that
// web.config names (the viewer's report folder). Only the operations the Report Desk BIRT handler calls.
using System;
using System.Configuration;
using System.IO;
using System.Web;
using System.Web.Services;

namespace BirtFileServer
{
    [WebService(Namespace = FileServer.ServiceNamespace)]
    public class FileServer : WebService
    {
        public const string ServiceNamespace = "http://www.vendor.example/Agora.Birt.WS/BirtFileServer";

        private static string Root
        {
            get
            {
                string root = ConfigurationManager.AppSettings["BirtFileServer.RootDirectory"] ?? "App_Data/reports";
                return Path.IsPathRooted(root) ? root : Path.Combine(HttpRuntime.AppDomainAppPath, root);
            }
        }

        // "\123\Report.rptdesign" below the root; a path that leaves the root is refused
        private static string Resolve(string path)
        {
            string full = Path.GetFullPath(Path.Combine(Root, path.Replace('\\', '/').TrimStart('/')));
            if (!full.StartsWith(Path.GetFullPath(Root), StringComparison.Ordinal))
                throw new ArgumentException("Path outside the report folder: " + path);
            return full;
        }

        [WebMethod]
        public bool IsEnabled()
        {
            return !"false".Equals(ConfigurationManager.AppSettings["BirtFileServer.Enabled"], StringComparison.OrdinalIgnoreCase);
        }

        [WebMethod]
        public bool HasAccess()
        {
            return AccessErrorMessage().Length == 0;
        }

        /// <summary>Empty when the report folder can be written.</summary>
        [WebMethod]
        public string AccessErrorMessage()
        {
            try
            {
                Directory.CreateDirectory(Root);
                string probe = Path.Combine(Root, ".access");
                File.WriteAllText(probe, "");
                File.Delete(probe);
                return "";
            }
            catch (Exception e)
            {
                return e.Message;
            }
        }

        [WebMethod]
        public bool AddFolder(string folder)
        {
            try { Directory.CreateDirectory(Resolve(folder)); return true; }
            catch (Exception) { return false; }
        }

        [WebMethod]
        public bool RemoveFolder(string folder)
        {
            try
            {
                string dir = Resolve(folder);
                if (Directory.Exists(dir))
                    Directory.Delete(dir, true);
                return true;
            }
            catch (Exception) { return false; }
        }

        [WebMethod]
        public bool AddFile(byte[] key, byte[] data, string path)
        {
            try
            {
                string file = Resolve(path);
                Directory.CreateDirectory(Path.GetDirectoryName(file));
                File.WriteAllBytes(file, data);
                return true;
            }
            catch (Exception) { return false; }
        }
    }
}
