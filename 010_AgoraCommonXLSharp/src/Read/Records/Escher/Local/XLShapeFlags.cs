/*
 * Each member is one distinct bit, so values combine with bitwise OR and are tested with AND.
 * Without [Flags], ToString prints such a combination as a number.
 */
namespace Agora.Common.XLSharp.Read.Records.Escher.Local {
    public enum XLShapeFlags {
        InGroup = 0x0001,
        Child = 0x0002,
        Patriarch = 0x0004,
        Deleted = 0x0008,
        OleShape = 0x0010,
        HaveMaster = 0x0020,
        FlipHorizontal = 0x0040,
        FlipVertical = 0x0080,
        Connector = 0x0100,
        HaveAnchor = 0x200,
        Background = 0x0400,
        HaveShapeProperty = 0x0800,
    }
}
