namespace Agora.Common.XLSharp.XLCharting.Formats {
    /// <summary>
    /// Specifie the types of data item marker
    /// </summary>
    public enum XLChartMarkerFormatTypes {
        /// <summary>
        /// No maker set.
        /// </summary>
        NoMarker = 0,
        /// <summary>
        /// Numbered markers run 1 to 9 with no gaps; NoMarker is 0.
        /// </summary>
        Square = 1,
        Diamond = 2,
        Triangle = 3,
        /// <summary>
        /// Cross type marker.
        /// </summary>
        X = 4,
        /// <summary>
        /// Start is named as it stands.
        /// </summary>
        Start = 5,
        /// <summary>
        /// Vertical hyphen.
        /// </summary>
        DowJones = 6,
        /// <summary>
        /// Horizaontal hyphen.
        /// </summary>
        StandardDeviation = 7,
        /// <summary>
        /// Circle and PlusSign take 8 and 9 after the hyphen markers.
        /// </summary>
        Circle = 8,
        PlusSign = 9
    }
}
