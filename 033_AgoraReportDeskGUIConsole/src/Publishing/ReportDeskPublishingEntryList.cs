/*
 * Callback signatures for a single publishing entry update and for whole-list updates.
 */
using System;

namespace Agora.ReportDesk.GUI.Console.Publishing
{
    public delegate void ReportDeskPublishingEntryUpdateHandler(ReportDeskPublishingEntry entry);
    public delegate void ReportDeskPublishingEntryListUpdateHandler();
}
