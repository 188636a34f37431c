namespace Agora.Common.XLSharp.Read.Records.Workbook {
    /// <summary>
    /// Contains all the types of supbook reference.
    /// </summary>
    public enum XLSupportingBookTypes {
        /// <summary>
        /// Values are compared against numbers read from a file, so they must stay fixed.
        /// </summary>
        Internal = 0,
        External = 1,
        Addin = 2,
        Link = 3,
        /// <summary>
        /// Unknown is the last member and does not cover values past 4.
        /// </summary>
        Unknown = 4
    }
}
