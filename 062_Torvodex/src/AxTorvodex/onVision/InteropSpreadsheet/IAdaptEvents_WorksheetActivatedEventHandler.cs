/*
 * Declares the handler signature for the WorksheetActivated event and its argument object.
 */
namespace AxTorvodex.onVision.InteropSpreadsheet
{
    public delegate void IAdaptEvents_WorksheetActivatedEventHandler(object sender, IAdaptEvents_WorksheetActivatedEvent e);
}
