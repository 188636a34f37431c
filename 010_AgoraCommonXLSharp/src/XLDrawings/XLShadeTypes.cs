namespace Agora.Common.XLSharp.XLDrawings {
    /// <summary>
    /// Specifies the shading to apply to the filling of a shape.
    /// </summary>
    public enum XLShadeTypes {
        /// <summary>
        /// No shading.
        /// </summary>
        None = 0, 
        /// <summary>
        /// Regular gamma shading.
        /// </summary>
        Gamma = 0x01, 
        /// <summary>
        /// Regular sigma shading.
        /// </summary>
        Sigma = 0x02, 
        /// <summary>
        /// Gamma with bands.
        /// </summary>
        Band = 0x04, 
        /// <summary>
        /// Band with reduced colours.
        /// </summary>
        OneColour = 0x08, 
        /// <summary>
        /// Default 0x40000003 sets bit 30 plus Gamma 0x01 and Sigma 0x02, so it overlaps the other
        /// flags and is not a value of its own.
        /// </summary>
        Default = 0x40000003
    }
}
