/*
 * Adds one option for the PowerPoint handler, whether hidden slides are published, on top of the
 * base publishing options. It also stores that option to a string buffer as "Yes" or "No" and
 * restores it from one.
 */
using Agora.ReportDesk.Documents.Publishing;
using Agora.ReportDesk.Common;

namespace Agora.ReportDesk.Documents.PowerPoint.Publishing
{
    /// <summary>
    /// The PowerPoint handler's publishing options: whether hidden slides are published too.
    /// </summary>
    public class PublishingOptions : ReportDeskPublishingOptions
    {
        private bool _publishHiddenSlide = false;

        public PublishingOptions(ReportDeskDefaultSettings defaultSettings)
            : base(defaultSettings)
        {
        }

        public bool PublishHiddenSlide
        {
            get { return _publishHiddenSlide; }
            set { _publishHiddenSlide = value; }
        }

        public override string SaveToBuffer()
        {
            return _publishHiddenSlide ? "Yes" : "No";
        }

        public static PublishingOptions FromBuffer(string buffer, ReportDeskDefaultSettings defaultSettings)
        {
            PublishingOptions output = new PublishingOptions(defaultSettings);
            // Any buffer other than exactly "Yes", such as "yes" or null, reads as false, so a
            // round trip through SaveToBuffer keeps the value.
            output.PublishHiddenSlide = buffer == "Yes";
            return output;
        }
    }
}
