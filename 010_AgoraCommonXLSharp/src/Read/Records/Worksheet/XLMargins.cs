/*
 * Names the four margins; with no explicit values they run Top 0, Left 1, Bottom 2, Right 3.
 */
namespace Agora.Common.XLSharp.Read.Records.Worksheet {
    internal enum XLMargins {
        Top,
        Left,
        Bottom,
        Right
    }
}
