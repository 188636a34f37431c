/*
 * Declares the handler signature for the StartRecalc event and its argument object.
 */
namespace AxTorvodex.onVision.InteropSpreadsheet
{
    public delegate void IAdaptEvents_StartRecalcEventHandler(object sender, IAdaptEvents_StartRecalcEvent e);
}
