using System.Runtime.InteropServices;

namespace Dorveren.ZALVOTIA.SharePoint.Publish
{
    /// <summary>
    /// The versioning of a SharePoint library: none, major versions only, or major and minor.
    /// </summary>
    [ComVisible(true)]
    public enum VersionType
    {
        None = 0,
        Major = 1,
        MajorOrMinor = 2
    }
}
