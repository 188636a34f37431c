/*
 * Declares the handler signature for the SuspendScripting event and its argument object.
 */
namespace AxTorvodex.onVision.InteropSpreadsheet
{
    public delegate void IAdaptEvents_SuspendScriptingEventHandler(object sender, IAdaptEvents_SuspendScriptingEvent e);
}
