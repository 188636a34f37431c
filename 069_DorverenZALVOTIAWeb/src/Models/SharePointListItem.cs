/*
 * Holds one list item's id, name, URL and version, and derives its extension and file type from
 * the name. Setting FileName is the only path that changes Extension and FileType, and each
 * assignment recomputes both, so they always follow the latest name. Until FileName is set, both
 * keep their field defaults.
 */
using Dorveren.ZALVOTIA.WebEnabled.Facade.ICEFile;
using Dorveren.ZALVOTIA.Web.Utils;
using Dorveren.ZALVOTIA.SharePoint.Publish;
using System;

namespace Dorveren.ZALVOTIA.Web.Models
{
    public class SharePointListItem
    {
        private string _id;
        private string _fileName;
        private string _extension;
        private string _url;
        private FileType _fileType;
        private VersionType _versionType;

        public string Id
        {
            set { _id = value; }
            get { return _id; }
        }

        public string FileName
        {
            get { return _fileName; }
            set 
            {
                _fileName = value;
                _extension = WebUtils.GetFileExtension(_fileName);
                // The match ignores case, so "REPORT.ICE" counts as a report file. Any other
                // extension, including none, gives FileType.Unknown.
                if (String.Compare("ice", _extension, ignoreCase: true) == 0)
                {
                    _fileType = FileType.ExecutiveReport;
                }
                else if ((String.Compare("xls", _extension, ignoreCase: true) == 0) || (String.Compare("xlsx", _extension, ignoreCase: true) == 0))
                {
                    // Both the older and the newer spreadsheet extensions map to the same type, in
                    // any case, so "Book.XLSX" gives OfficeExcel.
                    _fileType = FileType.OfficeExcel;
                }
                else
                {
                    _fileType = FileType.Unknown;
                }
            }
        }

        /// <summary>
        /// There is no setter, so the value comes only from the FileName setter.
        /// </summary>
        public String Extension
        {
            get { return _extension; }
        }

        public string Url
        {
            set { _url = value; }
            get { return _url; }
        }

        /// <summary>
        /// Read-only for the same reason as Extension.
        /// </summary>
        public FileType FileType
        {
            get { return _fileType; }
        }

        public VersionType VersionType
        {
            set { _versionType = value; }
            get { return _versionType; }
        }
    }
}
