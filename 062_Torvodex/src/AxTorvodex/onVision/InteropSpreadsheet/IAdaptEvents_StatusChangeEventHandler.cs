/*
 * Declares the handler signature for the StatusChange event and its argument object.
 */
namespace AxTorvodex.onVision.InteropSpreadsheet
{
    public delegate void IAdaptEvents_StatusChangeEventHandler(object sender, IAdaptEvents_StatusChangeEvent e);
}
