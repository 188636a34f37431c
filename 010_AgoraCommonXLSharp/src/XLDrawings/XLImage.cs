using Agora.Common.XLSharp.Read.Records.Worksheet;

namespace Agora.Common.XLSharp.XLDrawings
{
    /// <summary>
    /// A picture on a sheet. Properties.Blip.PIB is the 1-based index of its image in the
    /// workbook's blip store (GlobalEscherData).
    /// </summary>
    public class XLImage : XLShapeBase
    {
        internal XLImage(XLWorksheet worksheet, BiffObjRecord objRecord)
            : base(XLShapeTypes.Image, worksheet, objRecord)
        {
        }

        internal override void InitalizeShape()
        {
        }
    }
}
