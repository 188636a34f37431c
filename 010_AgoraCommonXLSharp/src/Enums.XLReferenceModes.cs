namespace Agora.Common.XLSharp {
    /// <summary>
    /// A1 is 1 and R1C1 is 0, so a zeroed value means R1C1, not A1.
    /// </summary>
    public enum XLReferenceModes {
        // A1:B10 reference format
        A1Mode = 0x0001,
        // R1C1:R10C2 reference format
        R1C1Mode = 0x0000,
    }
}
