/*
 * Print orientations; Landscape is 0, so it is the default.
 */
namespace Agora.Common.XLSharp {
    public enum XLPrintOrienation {
        Landscape = 0x00,
        Portrait = 0x01,
    }
}
