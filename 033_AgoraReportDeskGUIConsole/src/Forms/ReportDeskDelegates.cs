/*
 * Callback signatures for refreshing a console tree node and the publishing list.
 */
using System;

namespace Agora.ReportDesk.GUI.Console.Forms
{
    public delegate void RefreshConsoleTree(int nodeID);
    public delegate void DisplayPublishingList();
    public delegate void UpdatePublishingList();
}
