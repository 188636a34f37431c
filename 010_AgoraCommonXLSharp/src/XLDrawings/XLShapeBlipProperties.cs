/*
 * Holds the picture settings of one drawn shape as plain properties with internal setters, so any
 * code can read them but only this assembly can set them; the class does no conversion or checking
 * of its own.
 */
namespace Agora.Common.XLSharp.XLDrawings {
    /// <summary>
    /// The picture (blip) properties of one drawn shape, filled in internally when drawings are read.
    /// </summary>
    public class XLShapeBlipProperties {
        /// <summary>
        /// Only this assembly can create one, and until the reader sets them, numbers are 0,
        /// strings null, flags false and colours Color.Empty.
        /// </summary>
        internal XLShapeBlipProperties() { }

        public int CropFromTop { get; internal set; }
        public int CropFromLeft { get; internal set; }
        public int CropFromRight { get; internal set; }
        public int CropFromBottom { get; internal set; }
        public int PIB { get; internal set; }
        public string PIBName { get; internal set; }
        public XLBlipFlags PIBFlags { get; internal set; }
        public int PictureTransparent { get; internal set; }
        public int PictureContrast { get; internal set; }
        public double PictureGamma { get; internal set; }
        public int PictureBrightness { get; internal set; }
        public int PictureID { get; internal set; }
        public System.Drawing.Color PictureFillColour { get; internal set; }
        public System.Drawing.Color PictureLineColour { get; internal set; }
        public System.Drawing.Color PictureDoubleShadowColour { get; internal set; }
        /// <summary>
        /// PIBPrint, PIBPrintName and PIBPrintFlags form a second set of values, kept apart from
        /// PIB, PIBName and PIBFlags.
        /// </summary>
        public int PIBPrint { get; internal set; }
        public string PIBPrintName { get; internal set; }
        public XLBlipFlags PIBPrintFlags { get; internal set; }
        public bool IsPictureActive { get; internal set; }
        public bool IsPictureBiLevel { get; internal set; }
        public bool IsPictureGray { get; internal set; }
        public bool NoHitTest { get; internal set; }
    }
}
