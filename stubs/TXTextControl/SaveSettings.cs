// Stand-in for TX Text Control .NET (TXTextControl.SaveSettings and CssSaveMode): the settings the program
// passes to TextControl.Save. The stand-in's HTML save writes the styles inline whatever the mode.
namespace TXTextControl
{
    public class SaveSettings
    {
        public string DocumentBasePath { get; set; }
        public CssSaveMode CssSaveMode { get; set; }
    }

    public enum CssSaveMode
    {
    }
}
