using System;

namespace Agora.Common.XLSharp.XLDrawings {
    /// <summary>
    /// Specifies the storage type of the image.
    /// </summary>
    public enum XLBlipFlags {
        /// <summary>
        /// Image is internal to the workbook. For writing use this value.
        /// </summary>
        Default = 0x0000,
        /// <summary>
        /// Image stored as plot file. For writing use this value.
        /// </summary>
        Comment = 0x0000,
        /// <summary>
        /// Image is external to the workbook. When reading, the value of Url and Path determine
        /// what has happened. If Url is true, a remote URL has been specified and will be contained in Path.
        /// Otherwise a local file has been specified and will be contained in path. When writing
        /// use this value if referencing local file.
        /// </summary>
        File = 0x0001,
        /// <summary>
        /// Image is external to the workbook. Path will contain a remote URL. Use this value for writing.
        /// </summary>
        URL = 0x0002,
        /// <summary>
        /// Mask for determining the type of image reference.
        /// </summary>
        Type = 0x0003,
        /// <summary>
        /// Specifies whether the image must be compressed or not when saving.
        /// </summary>
        DontSave = 0x0004,
        /// <summary>
        /// Specifies whether a local file must be embedded when saving the file or whether
        /// we should just create a reference.
        /// </summary>
        LinkToFile = 0x0008
    }
}
