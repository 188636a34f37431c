namespace Agora.Common.XLSharp {
    /// <summary>
    /// Distinguishes a plain external name from a DDE link or an OLE link.
    /// </summary>
    public enum XLExternalNameTypes {
        ExternalName = 0x0000,
        DDELink = 0x0001,//          DDE link
        OLELink = 0x0002,//          OLE link
    }
}
