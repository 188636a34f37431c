// Stand-in for TX Text Control .NET (TXTextControl.StreamType, BinaryStreamType, StringStreamType): the formats
// the program loads and saves.
namespace TXTextControl
{
    public enum StreamType
    {
        InternalUnicodeFormat,
        InternalFormat,
        HTMLFormat
    }

    public enum BinaryStreamType
    {
        MSWord
    }

    public enum StringStreamType
    {
        RichTextFormat
    }
}
