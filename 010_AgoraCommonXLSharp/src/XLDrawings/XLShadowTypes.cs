using System;

namespace Agora.Common.XLSharp.XLDrawings {
    /// <summary>
    /// Specifies the types of shadow a shape is allowed to have. The presence of the shadow
    /// determines which of the flags for rendering the shadow is used.
    /// </summary>
    public enum XLShadowTypes {
        /// <summary>
        /// Values 0 to 5 are stored as numbers and must stay fixed.
        /// </summary>
        Offset = 0,
        Double = 1,
        Rich = 2,
        Shape = 3,
        Drawing = 4,
        EmbossOrEngrave = 5,
    }
}
