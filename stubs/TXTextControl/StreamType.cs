// Stand-in for TX Text Control .NET (TXTextControl.StreamType): the formats the program loads and saves.
namespace TXTextControl
{
    public enum StreamType
    {
        InternalUnicodeFormat,
        HTMLFormat
    }
}
