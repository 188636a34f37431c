/*
 * Publishing entry states, left at default integer values starting from 0 in declared order.
 */
using System;

namespace Agora.ReportDesk.GUI.Console.Publishing
{
    public enum ReportDeskPublishingStates
    {
        Waiting,
        Publishing,
        Finished,
        Cancelled,
        Failed,
        GettingOptions
    }
}
