using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;
using System.Net;
using System.Runtime.InteropServices;

using System.Xml.Linq;
using System.Xml;
using LansaRio.Common.Util.Logging;
using LansaRio.Common.Util.Error;
using System.Text.RegularExpressions;
using Dorveren.ZALVOTIA.SharePoint.Publish.SiteDataService;

namespace Dorveren.ZALVOTIA.SharePoint.Publish
{
    /// <summary>
    /// This class exposes the methods and properties necessary for publish file to sharepoint or query the attribution of sharepoint site.
    /// </summary>
    /// <example>
    /// The following code represent a sample to publish file to SharePoint using unmanaged code
    /// <code language="CSHARP">
    /// object publishHelper = Activator.CreateInstance(typeof(Dorveren.ZALVOTIA.SharePoint.Publish.PublishHelper));
    /// </code>
    /// </example>
    [ClassInterface(ClassInterfaceType.None)]
    [ComVisible(true)]
    public class PublishHelper:IPublishHelper
    {
        /// <summary>
        /// A service endpoint is the site URL plus SERVICE_PATH plus a name. For example, site "S"
        /// and LISTS_SERVICE_NAME give "S/_vti_bin/Lists.asmx".
        /// </summary>
        private const string SERVICE_PATH = "/_vti_bin/";
        private const string SITE_DATA_SERVICE_NAME = "sitedata.asmx";
        private const string COPY_SERVICE_NAME = "Copy.asmx";
        private const string LISTS_SERVICE_NAME = "Lists.asmx";
        private const string VERIONS_SERIVCE_NAME = "Versions.asmx";
        private const string DWS_SERVICE_NAME = "DWS.asmx";

        /// <summary>
        /// logger in charge of logging infomation.
        /// </summary>
        private static ISSLog s_log = new SSLog(typeof(PublishHelper));
        #region IPublishHelper Members
        /// <summary>
        /// Retrieve the version oformation of SharePoint site specified.
        /// </summary>
        /// <param name="sharePointURL">The specified SharePoint URL.</param>
        /// <returns>The VersionType representing the versioning setting of SharePoint Site.</returns>
        public VersionType RetrieveVersionType(string sharePointURL)
        {
            // The URL must end with "/" and hold a path after the host, because the list name is
            // cut from it below.
            ValidURL(sharePointURL);
            string spSiteURL = this.ParseSiteUrl(sharePointURL);
            Dorveren.ZALVOTIA.SharePoint.Publish.ListReference.Lists listService = new Dorveren.ZALVOTIA.SharePoint.Publish.ListReference.Lists();
            listService.Url = this.ParseSPServiceUrl(sharePointURL, LISTS_SERVICE_NAME);
            listService.UseDefaultCredentials = true;

            // The list name is the segment right after the site URL. For site "S" and URL
            // "S/Docs/Sub/", the cut starts at S.Length + 1 and ends at the next "/", giving
            // "Docs". When the URL stops at the list, the trailing slash that ValidURL demands is
            // what ends the segment.
            return this.RetrieveVersionType(listService, sharePointURL.Substring(spSiteURL.Length + 1, sharePointURL.IndexOf("/", spSiteURL.Length + 1) - spSiteURL.Length - 1));
        }

        /// <summary>
        /// Check it is support versioning.
        /// </summary>
        /// <param name="sharePointURL">The specified SharePoint URL.</param>
        /// <returns>True if it supports versioning;False if it does not support versioning.</returns>
        public bool SupportVersion(string sharePointURL)
        {
            ValidURL(sharePointURL);
            string spSiteURL = this.ParseSiteUrl(sharePointURL);
            Dorveren.ZALVOTIA.SharePoint.Publish.ListReference.Lists listService = new Dorveren.ZALVOTIA.SharePoint.Publish.ListReference.Lists();
            listService.Url = this.ParseSPServiceUrl(sharePointURL, LISTS_SERVICE_NAME);
            listService.UseDefaultCredentials = true;

            // Same list-name rule as RetrieveVersionType.
            return this.SupportVersion(listService, sharePointURL.Substring(spSiteURL.Length + 1, sharePointURL.IndexOf("/", spSiteURL.Length + 1) - spSiteURL.Length - 1));
        }

        /// <summary>
        /// Retrieve the Base64 string of the file specifed.
        /// </summary>
        /// <param name="localFilePath">The file path on the local disk.</param>
        /// <returns>The string representing the contents of the file specifed.</returns>
        public string GetFileBase64String(string localFilePath)
        {
            ArgumentHelper.CheckNotNullOrEmpty("localFilePath", localFilePath);
            using (FileStream sourceFile = new FileStream(localFilePath, FileMode.Open, FileAccess.Read))
            using (BinaryReader reader = new BinaryReader(sourceFile))
            {
                long numBytes = new FileInfo(localFilePath).Length;
                byte[] buffer = reader.ReadBytes((int)numBytes);
                // Base64 turns every 3 bytes into 4 characters, so a 300-byte file gives a
                // 400-character string.
                return Convert.ToBase64String(buffer);
            }
        }

        /// <summary>
        /// Encode the given string to a sequence of bytes UTF8 encoded.
        /// </summary>
        /// <param name="data">The string to encode.</param>
        /// <returns>The byte array representing the given string encoded by UTF8.</returns>
        public byte[] EncodingToUTF8Bytes(string data)
        {
            ArgumentHelper.CheckNotNull("data", data);
            // Encoding.UTF8.GetBytes writes no byte order mark. "é" takes 2 bytes, so "café" gives
            // 5.
            return Encoding.UTF8.GetBytes(data);
        }

        /// <summary>
        /// Upload report file to specified web server directory.
        /// </summary>
        /// <param name="reportFilePath">The path of generated report file on local disk.</param>
        /// <param name="newReportFileName">The generated file name.</param>
        /// <param name="reportFileUploaderWSDlURL">The url to WSDL of ReportFileUploadService.</param>
        /// <returns>Indicate whether or not upload operation successful.</returns>
        public string UploadReportFile(string reportFilePath, string newReportFileName, string reportFileUploaderWSDlURL)
        {
            ArgumentHelper.CheckNotNullOrEmpty("reportFilePath", reportFilePath);
            ArgumentHelper.CheckNotNullOrEmpty("newReportFileName", newReportFileName);
            ArgumentHelper.CheckNotNullOrEmpty("reportFileUploaderWSDlURL", reportFileUploaderWSDlURL);

            string result = string.Empty;
            byte[] reportFileStream = null;
            using (FileStream sourceFile = new FileStream(reportFilePath, FileMode.Open, FileAccess.Read))
            using (BinaryReader reader = new BinaryReader(sourceFile))
            {
                long numBytes = new FileInfo(reportFilePath).Length;
                reportFileStream = reader.ReadBytes((int)numBytes);
            }

            Dorveren.ZALVOTIA.SharePoint.Publish.ReportFileUploaderWS.ReportFileUploadService service = 
                new Dorveren.ZALVOTIA.SharePoint.Publish.ReportFileUploaderWS.ReportFileUploadService();
            // The caller's URL replaces the settings default. The call runs under the process's
            // Windows identity.
            service.Url = reportFileUploaderWSDlURL;
            service.UseDefaultCredentials = true;
            // The returned string is passed back unchanged; its meaning is set by the upload
            // service.
            result = service.UploadReportFile(reportFileStream, newReportFileName);

            return result;
        }

        /// <summary>
        /// Find the location on sharepoint.
        /// </summary>
        /// <returns>The location selected by user from folder selection dialog.</returns>
        public string FindLocationOnSharepoint()
        {
            // Excel is started only to borrow its Office folder picker, so Excel must be installed
            // where this runs.
            Microsoft.Office.Interop.Excel.Application excel = new Microsoft.Office.Interop.Excel.Application();
            Microsoft.Office.Core.FileDialog fileDialog = excel.get_FileDialog(Microsoft.Office.Core.MsoFileDialogType.msoFileDialogFolderPicker);
            fileDialog.Title = "Select SharePoint Location";
            fileDialog.Show();
            excel.Visible = false;

            return fileDialog.InitialFileName;
        }

        
        /// <summary>
        /// Publish file to sharepoint according to default policy.
        /// </summary>
        /// <param name="publishedSharePointFileUri">The URL that published file will be</param>
        /// <param name="localFilePath">The URL of the file on the local disk</param>
        public void Publish(string publishedSharePointFileUri, string localFilePath)
        {
            ArgumentHelper.CheckNotNullOrEmpty("localFilePath", localFilePath);
            // PublishOption.None makes the upload promote a minor version to major afterwards.
            this.Publish(publishedSharePointFileUri, localFilePath, PublishOption.None);
        }
       
        /// <summary>
        /// Publish file to sharepoint with specified publish option.
        /// </summary>
        /// <param name="publishedSharePointFileUri">The URL that published file will be</param>
        /// <param name="localFilePath">The URL of the file on the local disk</param>
        /// <param name="domainName">The name of the Domain that the credential of login SharePoint belongs to </param>
        /// <param name="userName">The username of login SharePoint</param>
        /// <param name="password">The password of login SharePoint</param>
        public void Publish(string publishedSharePointFileUri, string localFilePath, string domainName, string userName, string password)
        {
            ArgumentHelper.CheckNotNullOrEmpty("localFilePath", localFilePath);
            ArgumentHelper.CheckNotNullOrEmpty("domainName", domainName);
            ArgumentHelper.CheckNotNullOrEmpty("userName", userName);
            ArgumentHelper.CheckNotNullOrEmpty("password", password);

            this.Publish(publishedSharePointFileUri, localFilePath, domainName, userName, password, PublishOption.None);
        }
        /// <summary>
        /// Publish file to sharepoint with specified publish option.
        /// </summary>
        /// <param name="publishedSharePointFileUri">The URL that published file will be</param>
        /// <param name="localFilePath">The URL of the file on the local disk</param>
        /// <param name="option">The specified publish option</param>
        public void Publish(string publishedSharePointFileUri, string localFilePath, PublishOption option)
        {
            ArgumentHelper.CheckNotNullOrEmpty("localFilePath", localFilePath);

            Dorveren.ZALVOTIA.SharePoint.Publish.CopyReference.Copy myCopyService = new Dorveren.ZALVOTIA.SharePoint.Publish.CopyReference.Copy();
            // Runs as the current Windows user. The overload below uses explicit credentials
            // instead.
            myCopyService.Credentials = CredentialCache.DefaultCredentials;
            myCopyService.UseDefaultCredentials = true;

            Publish(myCopyService, publishedSharePointFileUri, localFilePath, option);
        }
        /// <summary>
        /// Publish file to sharepoint with specified publish option.
        /// </summary>
        /// <param name="publishedSharePointFileUri">The URL that published file will be</param>
        /// <param name="localFilePath">The URL of the file on the local disk</param>
        /// <param name="domainName">The name of the Domain that the credential of login SharePoint belongs to </param>
        /// <param name="UserName">The username of login SharePoint</param>
        /// <param name="password">The password of login SharePoint</param>
        /// <param name="option">The specified publish option</param>
        public void Publish(string publishedSharePointFileUri, string localFilePath, string domainName, string UserName, string password, PublishOption option)
        {
            ArgumentHelper.CheckNotNullOrEmpty("localFilePath", localFilePath);
            ArgumentHelper.CheckNotNullOrEmpty("domainName", domainName);
            ArgumentHelper.CheckNotNullOrEmpty("UserName", UserName);
            ArgumentHelper.CheckNotNullOrEmpty("password", password);

            Dorveren.ZALVOTIA.SharePoint.Publish.CopyReference.Copy myCopyService = new Dorveren.ZALVOTIA.SharePoint.Publish.CopyReference.Copy();
            NetworkCredential credentials = new NetworkCredential();
            credentials.Domain = domainName;
            credentials.UserName = UserName;
            credentials.Password = password;
            // These credentials reach the copy and the later check-out and check-in. Version
            // lookup and deletion run under the process's default credentials.
            myCopyService.Credentials = credentials;

            Publish(myCopyService, publishedSharePointFileUri, localFilePath, option);
        }

        /// <summary>
        /// Create empty folder to specified sharepoint folder.
        /// </summary>
        /// <param name="destinationFolderUrl">The URL of the specified sharepoint folder.</param>
        public void CreateFolder(string destinationFolderUrl, string domain, string username, string password)
        {
            try
            {
                string siteRoot = this.ParseSPServiceRoot(destinationFolderUrl);
                // This makes the folder path relative to the server: root + "/sites/a/Docs/New"
                // gives "sites/a/Docs/New".
                string destinationFolderServerRelativeUrl = destinationFolderUrl.Replace(siteRoot + "/", "");

                Dorveren.ZALVOTIA.SharePoint.Publish.DWSWebReference.Dws dwsService = new Dorveren.ZALVOTIA.SharePoint.Publish.DWSWebReference.Dws();
                // DWS is addressed at the server root to match the server-relative folder path.
                dwsService.Url = siteRoot + "/_vti_bin/DWS.asmx";
                // This NetworkCredential constructor takes user, password and domain in that
                // order.
                dwsService.Credentials = new NetworkCredential(username, password, domain);
                dwsService.CreateFolder(destinationFolderServerRelativeUrl);
            }
            catch (Exception ex)
            {
                s_log.Error("Failed to create folder", ex);
                // Any failure here, including an unparseable URL, is logged and surfaces as
                // CreateFolderException.
                throw new CreateFolderException(ex);
            }
        }

        private void Publish(Dorveren.ZALVOTIA.SharePoint.Publish.CopyReference.Copy myCopyService, string publishedSharePointFileUri, string localFilePath, PublishOption option)
        {
            // The Copy endpoint is derived from the target file URL, which costs a SiteData call
            // before any upload.
            myCopyService.Url = this.ParseSPServiceUrl(publishedSharePointFileUri, COPY_SERVICE_NAME);
            Dorveren.ZALVOTIA.SharePoint.Publish.CopyReference.FieldInformation fieldInformation = new Dorveren.ZALVOTIA.SharePoint.Publish.CopyReference.FieldInformation();
            // A single empty FieldInformation is sent, so no column values are set on the uploaded
            // item.
            Dorveren.ZALVOTIA.SharePoint.Publish.CopyReference.FieldInformation[] information = new Dorveren.ZALVOTIA.SharePoint.Publish.CopyReference.FieldInformation[] { fieldInformation };

            byte[] bytes = File.ReadAllBytes(localFilePath);

            Dorveren.ZALVOTIA.SharePoint.Publish.CopyReference.CopyResult cr = new Dorveren.ZALVOTIA.SharePoint.Publish.CopyReference.CopyResult();
            // This is a placeholder; CopyIntoItems replaces cra through its out parameter.
            Dorveren.ZALVOTIA.SharePoint.Publish.CopyReference.CopyResult[] cra = new Dorveren.ZALVOTIA.SharePoint.Publish.CopyReference.CopyResult[] { cr };

            // Only the target name changes; the local file keeps its name. Uploads with this
            // option also skip the major-version step below.
            if (option == PublishOption.NewWithTimeStamp)
            {
                string fileName, directory;
                ParseFileName(publishedSharePointFileUri, out fileName,out directory);
                // "Docs/report.xlsx" becomes "Docs/report_yyyyMMddHHmmss.xlsx", with the current
                // local time filled in.
                publishedSharePointFileUri = directory + this.AddTimeStampt(fileName);
            }

            string[] dAUrl = new string[] { publishedSharePointFileUri };
            try
            {
                uint ct = myCopyService.CopyIntoItems(localFilePath, dAUrl, information, bytes, out cra);
                // Zero is the Copy service's success return. The outcome for the single
                // destination is then read from cra[0], where a null ErrorMessage means it
                // succeeded.
                if (0 == ct)
                {
                    if (cra[0].ErrorMessage == null)
                    {
                        // Version promotion runs only for PublishOption.None.
                        if (option == PublishOption.None)
                        {
                            this.HandlePublishVersion(publishedSharePointFileUri, myCopyService.Credentials);
                        }
                    }
                    else
                    {
                        throw new PublishToSharepointException(cra[0].ErrorMessage);
                    }
                }
            }
            catch (PublishToSharepointException)
            {
                // Rethrown as is so it is not wrapped twice. Any other exception is logged and
                // wrapped once.
                throw;
            }
            catch (Exception ex)
            {
                s_log.Error(ex);
                throw new PublishToSharepointException(ex);
            }
        }

        /// <summary>
        /// Promotes the file's latest version to major by a check-out followed by a major check-in,
        /// then deletes the minor version that was latest before. A null version, or one already
        /// ending in ".0", needs nothing.
        /// </summary>
        private void HandlePublishVersion(string url, ICredentials credentials)
        {
            string version = GetLatestVersion(url);
            if (string.IsNullOrEmpty(version) || this.IsMajorVersion(version))
            {
                return;
            }
            try
            {
                Dorveren.ZALVOTIA.SharePoint.Publish.ListReference.Lists list = new Dorveren.ZALVOTIA.SharePoint.Publish.ListReference.Lists();
                list.Url = ParseSPServiceUrl(url, LISTS_SERVICE_NAME);
                list.Credentials = credentials;
                // "false" keeps the check-out on the server rather than taking a local copy.
                if (list.CheckOutFile(url, "false", null))
                {
                    // Check-in type "1" is a major check-in, here with an empty comment.
                    if (!list.CheckInFile(url, "", "1"))
                    {
                        // The check-out is undone so that a failed check-in does not leave the
                        // file checked out.
                        list.UndoCheckOut(url);
                        throw new PublishInMajorVersionToSharepointException();
                    }
                    // version still holds the number read before check-in, for example "1.1", so
                    // that minor version is the one deleted.
                    DeleteNonCurrentAndMinorVersion(url, version);
                }
                else
                {
                    throw new PublishInMajorVersionToSharepointException();
                }
            }
            catch (PublishInMajorVersionToSharepointException)
            {
                // Same rule as in Publish: this method's own exception passes through, and any
                // other is wrapped once.
                throw;
            }
            catch (Exception ex)
            {
                s_log.Error(ex);
                throw new PublishInMajorVersionToSharepointException(ex);
            }
        }
        /// <summary>
        /// Retrieve the version type setting of the list specifed.
        /// </summary>
        /// <param name="service">The Lists service used to query the list.</param>
        /// <param name="guidOrName">The GUID or name of the list.</param>
        /// <returns>The VersionType representing the type of version setting.</returns>
        private VersionType RetrieveVersionType(Dorveren.ZALVOTIA.SharePoint.Publish.ListReference.Lists service, string guidOrName)
        {
            // GetList answers with the list schema. The flags sit on the List element in the
            // SharePoint SOAP namespace, and Single requires exactly one such element.
            XmlElement el = service.GetList(guidOrName);
            XDocument doc = XDocument.Parse(el.OuterXml);
            var flags = doc.Descendants(XName.Get("List", "http://schemas.microsoft.com/sharepoint/soap/"))
                .Select(p => new
                {
                    VersioningEnabled = p.Attribute("EnableVersioning") == null ? false : (String.Compare(p.Attribute("EnableVersioning").Value, "true", true) == 0),
                    EnableMinorVersion = p.Attribute("EnableMinorVersion") == null ? false : (String.Compare(p.Attribute("EnableMinorVersion").Value, "true", true) == 0)
                })
                .Single();

            // A missing attribute counts as false, and "True" or "TRUE" match case-insensitively.
            // Versioning off gives None whatever EnableMinorVersion says. Versioning on gives
            // Major, or MajorOrMinor when minor versions are on too.
            if (flags.VersioningEnabled)
            {
                if (flags.EnableMinorVersion == false)
                {
                    return VersionType.Major;
                }
                else
                {
                    return VersionType.MajorOrMinor;
                }
            }
            return VersionType.None;
        }

        private bool SupportVersion(Dorveren.ZALVOTIA.SharePoint.Publish.ListReference.Lists service, string guidOrName)
        {
            XmlElement el = service.GetList(guidOrName);
            XDocument doc = XDocument.Parse(el.OuterXml);
            var flags = doc.Descendants(XName.Get("List", "http://schemas.microsoft.com/sharepoint/soap/"))
                .Select(p => new
                {
                    VersioningEnabled = p.Attribute("EnableVersioning") == null ? null : p.Attribute("EnableVersioning").Value,
                })
                .Single();

            // A missing EnableVersioning attribute means no versioning. The comparison below
            // ignores case.
            if (flags.VersioningEnabled == null)
            {
                return false;
            }
            return flags.VersioningEnabled.ToUpper() == "true".ToUpper();
        }

        private string ParseSPServiceUrl(string url, string serviceName)
        {
            // The site URL comes from SiteData, so every service URL costs one lookup. For
            // example, site "S" and "Copy.asmx" give "S/_vti_bin/Copy.asmx".
            string spSiteUrl = this.ParseSiteUrl(url);
            return spSiteUrl + SERVICE_PATH + serviceName;
        }

        private string ParseSiteUrl(string url)
        {
            string siteUrl, siteTitle;
            SiteData sitedataService = new SiteData();
            sitedataService.UseDefaultCredentials = true;
            // SiteData is called at the server root because the site is not yet known.
            sitedataService.Url = this.ParseSPServiceRoot(url) + "/_vti_bin/" + SITE_DATA_SERVICE_NAME;

            // GetSiteUrl returns the URL of the site that contains url.
            sitedataService.GetSiteUrl(url, out siteUrl, out siteTitle);
            return siteUrl;
        }

        private void ValidURL(string url)
        {
            s_log.Debug("Validate the specified URL : '{0}'", url);
            if (string.IsNullOrEmpty(url))
            {
                s_log.Error("The specified URL is invalid ; '{0}'", url);
                throw new InvalidSharepointURLException();
            }
            // The trailing slash is needed by the list-name cut in RetrieveVersionType and
            // SupportVersion.
            if (!url.EndsWith("/"))
            {
                s_log.Error("The specified URL is invalid ; '{0}'", url);
                throw new InvalidSharepointURLException();
            }
            // Rejects a URL that is only the root plus its slash. A root of 8 characters followed
            // by "/" is 9 long, and 8 >= 9 - 1 fails it.
            if (this.ParseSPServiceRoot(url).Length >= url.Length - 1)
            {
                s_log.Error("The specified URL is invalid ; '{0}'", url);
                throw new InvalidSharepointURLException();
            }
        }

        private string ParseSPServiceRoot(string url)
        {
            s_log.Debug("Get sharepoint service root from URL : '{0}'", url);
            // The port, where the URL names one, belongs to the root.
            string pattern = @"http\:\/\/[a-zA-Z0-9][-a-zA-Z0-9]{0,62}(\.[a-zA-Z0-9][-a-zA-Z0-9]{0,62})*\.?(\:[0-9]+)?";
            Regex regex = new Regex(pattern);

            Match m = regex.Match(url);
            if (m.Success)
            {
                return m.Value;
            }
            s_log.Error("The specified URL is invalid ; '{0}'", url);
            throw new InvalidSharepointURLException();
        }

        private void ParseFileName(string url, out string fileName, out string urlWithoutFileName)
        {
            s_log.Debug("Get file name from URL : '{0}'", url);
            // "a/b/c.txt" splits into "c.txt" and "a/b/". With no "/", the whole url is the file
            // name and the directory is empty.
            int lastIndex = url.LastIndexOf('/');
            fileName = url.Substring(lastIndex + 1);
            urlWithoutFileName = url.Substring(0, lastIndex + 1);
        }

        private string AddTimeStampt(string fileName)
        {
            s_log.Debug("Add timestamp");
            // The stamp is local time to the second, so two uploads in the same second get the
            // same name.
            string timestamp = "_" + DateTime.Now.ToString("yyyyMMddHHmmss");
            // The stamp goes before the last dot, so "a.tar.gz" gives "a.tar_<stamp>.gz". A name
            // with no dot gets the stamp appended.
            int index = fileName.LastIndexOf('.');
            if (index == -1)
            {
                return fileName + timestamp;
            }
            else
            {
                return fileName.Insert(index, timestamp);
            }
        }

        private void DeleteNonCurrentAndMinorVersion(string fileUrl, string version)
        {
            Dorveren.ZALVOTIA.SharePoint.Publish.VersionsReference1.Versions service = new Dorveren.ZALVOTIA.SharePoint.Publish.VersionsReference1.Versions();
            service.Url = this.ParseSPServiceUrl(fileUrl, VERIONS_SERIVCE_NAME);
            service.Credentials = CredentialCache.DefaultCredentials;
            service.UseDefaultCredentials = true;
            service.DeleteVersion(fileUrl, version);
        }

        private string GetLatestVersion(string fileUrl)
        {
            Dorveren.ZALVOTIA.SharePoint.Publish.VersionsReference1.Versions service = new Dorveren.ZALVOTIA.SharePoint.Publish.VersionsReference1.Versions();
            service.Url = this.ParseSPServiceUrl(fileUrl, VERIONS_SERIVCE_NAME);
            service.Credentials = CredentialCache.DefaultCredentials;
            service.UseDefaultCredentials = true;
            XmlNode node = service.GetVersions(fileUrl);
            XDocument sa = XDocument.Parse(node.OuterXml);
            var result = sa.Element(XName.Get("results", "http://schemas.microsoft.com/sharepoint/soap/"));

            var all = result.Elements();
            // Only the entry whose version starts with "@" is taken, and the "@" is dropped:
            // "@1.1" gives "1.1". The result is null when there is no such entry.
            var version = all.Where(p=>p.Name.LocalName == "result" && p.Attribute("version").Value.StartsWith("@")).Select(p => p.Attribute("version").Value);
            if (version.LongCount() > 0)
            {
                var v = version.First();
                return v.Substring(1);
            }
            return null;
        }

        private bool IsMajorVersion(string version)
        {
            if (string.IsNullOrEmpty(version))
            {
                return false;
            }
            // "2.0" and "10.0" count as major; "2.3" and "2.10" do not.
            return version.EndsWith(".0");
        }
        #endregion
    }
}
