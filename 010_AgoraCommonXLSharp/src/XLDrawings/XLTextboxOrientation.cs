using System.Linq;

namespace Agora.Common.XLSharp.XLDrawings {
    /// <summary>
    /// Specifies the textbox text orientation.
    /// </summary>
    public enum XLTextboxOrientation {
        /// <summary>
        /// The text runs horizontally from left to right.
        /// </summary>
        NoRotation = 0,
        /// <summary>
        /// The text is always displayed from bottom to top.
        /// </summary>
        BottomToTop = 1,
        /// <summary>
        /// The text is always rendered 90 counter clock wise.
        /// </summary>
        Rotate90CounterClockwise = 2,
        /// <summary>
        /// The text is always rendered 90 degrees clock wise.
        /// </summary>
        Rotate90Clockwise = 3
    }
}
