// Stand-in for a SharePoint server's SOAP services (_vti_bin/Lists.asmx, Copy.asmx, Versions.asmx,
// sitedata.asmx, DWS.asmx): only the calls the program makes, working on the files of Store.
using System;
using System.Collections.Generic;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml;
using System.Xml.Serialization;

namespace SharePointServices
{
    internal static class Soap
    {
        internal const string NS = "http://schemas.microsoft.com/sharepoint/soap/";

        internal static SoapException Fault(string message)
        {
            return new SoapException(message, SoapException.ServerFaultCode);
        }
    }

    [WebService(Namespace = Soap.NS)]
    [WebServiceBinding(Name = "ListsSoap", Namespace = Soap.NS)]
    public class Lists : WebService
    {
        [WebMethod]
        [return: XmlAnyElement]
        public XmlElement GetList(string listName)
        {
            Versioning versioning;
            if (listName == null || !Store.Lists().TryGetValue(listName, out versioning))
                throw Soap.Fault("List does not exist: " + listName);
            XmlDocument doc = new XmlDocument();
            XmlElement list = doc.CreateElement("List", Soap.NS);
            list.SetAttribute("Title", listName);
            // Only Title, EnableVersioning and EnableMinorVersion are set, whereas SharePoint's
            // List element also carries the list's other attributes and its Fields.
            list.SetAttribute("EnableVersioning", versioning == Versioning.None ? "False" : "True");
            list.SetAttribute("EnableMinorVersion", versioning == Versioning.MajorOrMinor ? "True" : "False");
            return list;
        }

        /// <summary>False when the document does not exist or is checked out already.</summary>
        [WebMethod]
        public bool CheckOutFile(string pageUrl, string checkoutToLocal, string lastmodified)
        {
            string path = Store.RelativePath(pageUrl);
            if (!File.Exists(Store.FilePath(path)) || Store.IsCheckedOut(path)) return false;
            Store.SetCheckedOut(path, true);
            return true;
        }

        /// <summary>
        /// Type "0" checks in a minor version, "1" a major one, "2" overwrites the current one.
        /// False when the document is not checked out.
        /// </summary>
        [WebMethod]
        public bool CheckInFile(string pageUrl, string comment, string CheckinType)
        {
            // The comment argument is not stored anywhere, whereas SharePoint keeps a check-in
            // comment with the version it creates.
            string path = Store.RelativePath(pageUrl);
            if (!Store.IsCheckedOut(path)) return false;
            List<string> versions = Store.Versions(path);
            int major = 0, minor = 0;
            if (versions.Count > 0) Store.Split(versions[versions.Count - 1], out major, out minor);
            if (CheckinType == "1") versions.Add((major + 1) + ".0");
            else if (CheckinType == "0") versions.Add(major + "." + (minor + 1));
            else if (CheckinType != "2") throw Soap.Fault("Invalid check-in type: " + CheckinType);
            Store.SaveVersions(path, versions);
            Store.SetCheckedOut(path, false);
            return true;
        }

        [WebMethod]
        public bool UndoCheckOut(string pageUrl)
        {
            string path = Store.RelativePath(pageUrl);
            if (!Store.IsCheckedOut(path)) return false;
            Store.SetCheckedOut(path, false);
            return true;
        }
    }

    public class FieldInformation
    {
        [XmlAttribute] public string DisplayName;
        [XmlAttribute] public string InternalName;
        [XmlAttribute] public string Value;
    }

    public class CopyResult
    {
        [XmlAttribute] public string ErrorCode;
        [XmlAttribute] public string ErrorMessage;
        [XmlAttribute] public string DestinationUrl;
    }

    [WebService(Namespace = Soap.NS)]
    [WebServiceBinding(Name = "CopySoap", Namespace = Soap.NS)]
    public class Copy : WebService
    {
        /// <summary>
        /// Stores the bytes at each destination of a known library whose folder exists, as the
        /// document's next version: 1.0 over again without versioning, the next major version, or
        /// the next minor one where the library keeps minor versions.
        /// </summary>
        [WebMethod]
        public uint CopyIntoItems(string SourceUrl, string[] DestinationUrls, FieldInformation[] Fields, byte[] Stream, out CopyResult[] Results)
        {
            Dictionary<string, Versioning> lists = Store.Lists();
            Results = new CopyResult[DestinationUrls == null ? 0 : DestinationUrls.Length];
            for (int i = 0; i < Results.Length; i++)
            {
                CopyResult result = Results[i] = new CopyResult { DestinationUrl = DestinationUrls[i], ErrorCode = "Success" };
                try
                {
                    string path = Store.RelativePath(DestinationUrls[i]);
                    Versioning versioning;
                    if (!lists.TryGetValue(Store.ListOf(path), out versioning) || path.IndexOf('/') < 0)
                        throw new ArgumentException("The destination is not in a document library: " + DestinationUrls[i]);
                    string file = Store.FilePath(path);
                    Directory.CreateDirectory(Store.FilePath(Store.ListOf(path)));
                    if (!Directory.Exists(Path.GetDirectoryName(file)))
                        throw new ArgumentException("The destination folder does not exist: " + DestinationUrls[i]);
                    if (Store.IsCheckedOut(path))
                    {
                        result.ErrorCode = "DestinationCheckedOut";
                        result.ErrorMessage = "The document is checked out: " + DestinationUrls[i];
                        continue;
                    }
                    File.WriteAllBytes(file, Stream ?? new byte[0]);
                    List<string> versions = Store.Versions(path);
                    int major = 0, minor = 0;
                    if (versions.Count > 0) Store.Split(versions[versions.Count - 1], out major, out minor);
                    if (versioning == Versioning.None) versions = new List<string> { "1.0" };
                    else if (versioning == Versioning.Major) versions.Add((major + 1) + ".0");
                    else versions.Add(major + "." + (minor + 1));
                    Store.SaveVersions(path, versions);
                }
                catch (ArgumentException e)
                {
                    result.ErrorCode = "DestinationInvalid";
                    result.ErrorMessage = e.Message;
                }
            }
            return 0;
        }
    }

    [WebService(Namespace = Soap.NS)]
    [WebServiceBinding(Name = "VersionsSoap", Namespace = Soap.NS)]
    public class Versions : WebService
    {
        /// <summary>One result per version, newest first; the current one is marked with "@".</summary>
        [WebMethod]
        [return: XmlAnyElement]
        public XmlElement GetVersions(string fileName)
        {
            string path = Store.RelativePath(fileName);
            List<string> versions = Store.Versions(path);
            if (!File.Exists(Store.FilePath(path)) || versions.Count == 0)
                throw Soap.Fault("The document does not exist: " + fileName);
            XmlDocument doc = new XmlDocument();
            XmlElement results = doc.CreateElement("results", Soap.NS);
            for (int i = versions.Count - 1; i >= 0; i--)
            {
                XmlElement result = doc.CreateElement("result", Soap.NS);
                // Each result gets only version and url, whereas SharePoint's version results also
                // carry created, createdBy, size and comments.
                result.SetAttribute("version", (i == versions.Count - 1 ? "@" : string.Empty) + versions[i]);
                result.SetAttribute("url", fileName);
                results.AppendChild(result);
            }
            return results;
        }

        /// <summary>Removes an earlier version; the current one can't be deleted.</summary>
        [WebMethod]
        [return: XmlAnyElement]
        public XmlElement DeleteVersion(string fileName, string fileVersion)
        {
            string path = Store.RelativePath(fileName);
            List<string> versions = Store.Versions(path);
            int index = versions.IndexOf(fileVersion);
            if (index < 0) throw Soap.Fault("The version does not exist: " + fileVersion);
            if (index == versions.Count - 1) throw Soap.Fault("The current version can't be deleted: " + fileVersion);
            versions.RemoveAt(index);
            Store.SaveVersions(path, versions);
            return GetVersions(fileName);
        }
    }

    [WebService(Namespace = Soap.NS)]
    [WebServiceBinding(Name = "SiteDataSoap", Namespace = Soap.NS)]
    public class SiteData : WebService
    {
        /// <summary>This server holds one site: its root. The id is derived from the root's address.</summary>
        [WebMethod]
        public uint GetSiteUrl(string Url, out string siteUrl, out string siteId)
        {
            Uri uri;
            if (!Uri.TryCreate(Url, UriKind.Absolute, out uri)) throw Soap.Fault("Invalid URL: " + Url);
            siteUrl = uri.GetLeftPart(UriPartial.Authority);
            // The id is an MD5 hash of the lower-cased root address, so the same address always
            // gives the same id, whereas SharePoint returns the id the site was given when it was
            // created.
            using (MD5 md5 = MD5.Create())
                siteId = new Guid(md5.ComputeHash(Encoding.UTF8.GetBytes(siteUrl.ToLowerInvariant()))).ToString("B");
            return 0;
        }
    }

    [WebService(Namespace = Soap.NS + "dws/")]
    [WebServiceBinding(Name = "DwsSoap", Namespace = Soap.NS + "dws/")]
    public class Dws : WebService
    {
        /// <summary>Creates a folder inside a library; its parent must exist.</summary>
        [WebMethod]
        public string CreateFolder(string url)
        {
            string path;
            try { path = Store.RelativePath(url); } catch (ArgumentException) { return "<Error>InvalidUrl</Error>"; }
            if (!Store.Lists().ContainsKey(Store.ListOf(path)) || path.IndexOf('/') < 0) return "<Error>NoAccess</Error>";
            string dir = Store.FilePath(path);
            if (Directory.Exists(dir)) return "<Error>AlreadyExists</Error>";
            Directory.CreateDirectory(Store.FilePath(Store.ListOf(path)));
            if (!Directory.Exists(Path.GetDirectoryName(dir))) return "<Error>FolderNotFound</Error>";
            Directory.CreateDirectory(dir);
            return "<Result/>";
        }
    }
}
