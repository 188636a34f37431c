/*
 * Declares the handler signature for the WorksheetDeactivated event and its argument object.
 */
namespace AxTorvodex.onVision.InteropSpreadsheet
{
    public delegate void IAdaptEvents_WorksheetDeactivatedEventHandler(object sender, IAdaptEvents_WorksheetDeactivatedEvent e);
}
