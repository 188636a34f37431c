namespace Agora.Common.XLSharp.XLDrawings {
    /// <summary>
    /// Specifies the angle of the callout line.
    /// </summary>
    public enum XLCalloutAngles {

        /// <summary>
        /// Any angle.
        /// </summary>
        Any = 0,
        /// <summary>
        /// 30 Degree angle to textbox draw is in clockwise direction
        /// </summary>
        Angle30 = 1,
        /// <summary>
        /// 45 degree angle to display across.
        /// </summary>
        Angle45 = 2,
        /// <summary>
        /// 60 degree angle to textbox to display across.
        /// </summary>
        Angle60 = 3,
        /// <summary>
        /// 90 degree angle to textbox.
        /// </summary>
        Angle90 = 4,
        /// <summary>
        /// Horizontal to textbox.
        /// </summary>
        Angle0 = 5
    }
}
