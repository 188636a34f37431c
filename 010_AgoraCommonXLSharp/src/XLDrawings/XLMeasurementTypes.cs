namespace Agora.Common.XLSharp.XLDrawings {
    /// <summary>
    /// Specifies how the measurement is to be related to the shape being drawn.
    /// </summary>
    public enum XLMeasurementTypes {
        /// <summary>
        /// Values 8 to 11 are values 0 to 3 plus 8, and values 4 to 7 are values 0 to 3 plus 4:
        /// PixelFixedBig 10 is Pixels 2 plus 8.
        /// </summary>
        Default=0,
        /// <summary>
        /// EMUs 1, EMUFixed 5 and EMUFixedBig 9 share the low two bits of 1.
        /// </summary>
        EMUs = 1,
        /// <summary>
        /// Pixels.
        /// </summary>
        Pixels=2,
        /// <summary>
        /// Shape measurement. Specified measurement is with relation to item. The measurement is floating point.
        /// </summary>
        Shape=3,
        /// <summary>
        /// Keep aspect ratio.
        /// </summary>
        FixedAspect=4,
        /// <summary>
        /// EMU and fixed aspect.
        /// </summary>
        EMUFixed=5,
        /// <summary>
        /// Pixel and fixed ascpect.
        /// </summary>
        PixelFixed=6,
        /// <summary>
        /// Shape measurement, fixed ascpect.
        /// </summary>
        ShapeFixed = 7,
        /// <summary>
        /// Fixed aspect ratio - enlarge lower value once, as much as possible.
        /// </summary>
        FixedAspectEnlarge=8,
        /// <summary>
        /// EMU x fixed aspect enlarge.
        /// </summary>
        EMUFixedBig=9,
        /// <summary>
        /// Pixel x Fixed aspect enlarge (most likely the normal instance).
        /// </summary>
        PixelFixedBig=10,
        /// <summary>
        /// Shape measurement, fixed aspect, enlarge.
        /// </summary>
        ShapeFixedBig=11
    }
}
