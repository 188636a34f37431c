// Stand-in for TX Text Control .NET (TXTextControl.SaveSettings and CssSaveMode): the settings the program
// passes to TextControl.Save, and the file Save wrote. The stand-in's HTML save writes the styles inline whatever
// the mode, and a <base href> of DocumentBasePath.
namespace TXTextControl
{
    public class SaveSettings
    {
        public string DocumentBasePath { get; set; }
        public CssSaveMode CssSaveMode { get; set; }
        public string SavedFile { get; internal set; }
    }

    public enum CssSaveMode
    {
        ExternalUnformatted,
        Internal
    }
}
