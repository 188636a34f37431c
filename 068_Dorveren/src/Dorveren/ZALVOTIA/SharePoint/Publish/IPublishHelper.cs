/*
 * Declares the dual COM interface through which COM clients call PublishHelper. It reads a
 * SharePoint library's versioning, turns a file into Base64 and text into UTF-8 bytes, uploads a
 * report file through a web service, and publishes a local file to a SharePoint URL. Publishing
 * can run with or without explicit credentials and a PublishOption. It can also create a folder.
 */
using System.Runtime.InteropServices;

namespace Dorveren.ZALVOTIA.SharePoint.Publish
{
    /// <summary>
    /// The COM-visible face of PublishHelper: publishing files to SharePoint and reading a
    /// library's versioning.
    /// </summary>
    [ComVisible(true)]
    [InterfaceType(ComInterfaceType.InterfaceIsDual)]
    public interface IPublishHelper
    {
        /// <summary>
        /// RetrieveVersionType and SupportVersion expect a library URL with a path and a trailing
        /// slash; other URLs throw InvalidSharepointURLException, as PublishHelperTests shows.
        /// </summary>
        VersionType RetrieveVersionType(string sharePointURL);
        bool SupportVersion(string sharePointURL);
        string GetFileBase64String(string localFilePath);
        byte[] EncodingToUTF8Bytes(string data);
        string UploadReportFile(string reportFilePath, string newReportFileName, string reportFileUploaderWSDlURL);
        string FindLocationOnSharepoint();
        void Publish(string publishedSharePointFileUri, string localFilePath);
        void Publish(string publishedSharePointFileUri, string localFilePath, string domainName, string userName, string password);
        void Publish(string publishedSharePointFileUri, string localFilePath, PublishOption option);
        void Publish(string publishedSharePointFileUri, string localFilePath, string domainName, string UserName, string password, PublishOption option);
        void CreateFolder(string destinationFolderUrl, string domain, string username, string password);
    }
}
