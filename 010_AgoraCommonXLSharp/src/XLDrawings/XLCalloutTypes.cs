namespace Agora.Common.XLSharp.XLDrawings {
    /// <summary>
    /// Specifies the callout line type.
    /// </summary>
    public enum XLCalloutTypes {
        /// <summary>
        /// Values 0 to 3 are read as numbers, so their order must stay fixed.
        /// </summary>
        RightAngle=0,
        OneSegment=1,
        TwoSegment=2,
        ThreeSegment=3
    }
}
