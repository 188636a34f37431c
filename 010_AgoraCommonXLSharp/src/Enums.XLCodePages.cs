namespace Agora.Common.XLSharp {
    /// <summary>
    /// AppleMac, 0x8000, is far outside the range of the Windows code page numbers listed here.
    /// </summary>
    public enum XLCodePages {
        IBM_PC = 437,   //      IBM PC CP-437 (US)
        AppleMac = 0x8000,  //  Apple Macintosh
        ANSI_Win = 1252, //     ANSI Latin I (BIFF2-BIFF5)
    }
}
