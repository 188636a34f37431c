/*
 * Blip image kinds and usages; FirstClient and LastClient bound a range above the implicit members
 * numbered 0 to 7.
 */
namespace Agora.Common.XLSharp.Read.Records.Escher.Global
{
    public enum XLBlipTypes
    {
        Error,
        Unknown,
        EMF,
        WMF,
        Pict,
        Jpeg,
        Png,
        DIB,
        FirstClient = 32,
        LastClient = 255,
    }

    public enum XLBlipUsage
    {
        Default,
        Texture,
        Max = 255,
    }
}
