/*
 * Four line fill kinds with no gaps in the values: Solid 0, Pattern 1, Texture 2, Picture 3.
 */
namespace Agora.Common.XLSharp.XLDrawings {
    public enum XLLineTypes {
        Solid = 0,
        Pattern = 1,
        Texture = 2,
        Picture = 3
    }
}
