using System.Runtime.InteropServices;

namespace Dorveren.ZALVOTIA.SharePoint.Publish
{
    /// <summary>
    /// How Publish stores the file. None publishes and then promotes the upload to a major
    /// version; NewWithTimeStamp stores a new file whose name carries the time; the others only
    /// copy the file over the one there, which the library then keeps as its next version. The
    /// upper-case names are the ones the web pages send.
    /// </summary>
    [ComVisible(true)]
    public enum PublishOption
    {
        None = 0,
        MAJOR_VERSION = None,
        NewWithTimeStamp = 1,
        NEW_VERSION = NewWithTimeStamp,
        MINOR_VERSION = 2,
        OVERWRITE = 3
    }
}
