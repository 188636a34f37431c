/*
 * Image format codes; Error 0 and Unknown 1 come before the six formats EMF through DIB.
 */
namespace Agora.Common.XLSharp.XLDrawings {
    public enum XLImageTypes {
        Error = 0,
        Unknown = 1,
        EMF = 2,
        WMF = 3,
        Pict = 4,
        Jpeg = 5,
        Png = 6,
        DIB = 7,
    }
}
