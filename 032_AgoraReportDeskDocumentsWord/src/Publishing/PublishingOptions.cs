/*
 * Holds Word publishing settings on top of the shared defaults, adding an archive flag and an
 * archive name. SaveToBuffer and FromBuffer turn the flag to and from text, and the buffer holds
 * only that flag.
 */
using Agora.ReportDesk.Documents.Publishing;
using Agora.ReportDesk.Common;

namespace Agora.ReportDesk.Documents.Word.Publishing
{
    public class PublishingOptions : ReportDeskPublishingOptions
    {
        private bool _archiveData = false;

        public PublishingOptions(ReportDeskDefaultSettings defaultSettings)
            : base(defaultSettings)
        {
        }

        private string _archiveName = "";

        /// <summary>
        /// Passing an archive name also switches archiving on.
        /// </summary>
        public PublishingOptions(ReportDeskDefaultSettings defaultSettings, string archiveName)
            : base(defaultSettings)
        {
            _archiveData = true;
            _archiveName = archiveName;
        }

        public bool ArchiveData
        {
            get { return _archiveData; }
            set { _archiveData = value; }
        }

        public string ArchiveName
        {
            get { return _archiveName; }
            set { _archiveName = value; }
        }


        /// <summary>
        /// ArchiveName is not written; the result is just Yes or No.
        /// </summary>
        public override string SaveToBuffer()
        {
            if (!_archiveData)
                return "No";
            else
                return "Yes";
        }

        public static PublishingOptions FromBuffer(string buffer, ReportDeskDefaultSettings defaultSettings)
        {
            PublishingOptions output = new PublishingOptions(defaultSettings);
            // Only the exact, case-sensitive text Yes turns archiving on; any other text leaves it
            // off, and a null buffer does too.
            output.ArchiveData = buffer == "Yes";
            return output;
        }
    }

}
