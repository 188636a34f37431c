// Stand-in for the ribbon interfaces of the Office shared type library (Microsoft.Office.Core).
// Office is not rebuilt: the add-in implements IRibbonExtensibility, and the host program that plays
// Office's part hands in its own IRibbonUI and IRibbonControl objects to the ribbon callbacks.
namespace Microsoft.Office.Core
{
    /// <summary>Implemented by an add-in that gives Office its ribbon markup (customUI XML).</summary>
    public interface IRibbonExtensibility
    {
        string GetCustomUI(string RibbonID);
    }

    /// <summary>The loaded ribbon, handed to the customUI onLoad callback.</summary>
    public interface IRibbonUI
    {
        /// <summary>Asks the host to call the ribbon's get… callbacks again.</summary>
        void Invalidate();
    }

    /// <summary>The ribbon control that a callback is called for.</summary>
    public interface IRibbonControl
    {
        string Id { get; }
        string Tag { get; }
    }
}
