using Agora.Common.XLSharp.Read.Records.Worksheet;

namespace Agora.Common.XLSharp.XLDrawings
{
    /// <summary>
    /// A drawn shape (line, rectangle, oval, group, control) with no content of its own.
    /// </summary>
    public class XLShape : XLShapeBase
    {
        internal XLShape(XLWorksheet worksheet, BiffObjRecord objRecord)
            : base(XLShapeTypes.Shape, worksheet, objRecord)
        {
        }

        internal override void InitalizeShape()
        {
        }
    }
}
