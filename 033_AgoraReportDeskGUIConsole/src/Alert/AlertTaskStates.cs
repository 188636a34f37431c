/*
 * Alert task states, each pinned to a fixed integer from 0 to 4.
 */
using System;

namespace Agora.ReportDesk.GUI.Console.Alert
{
    public enum AlertTaskStates
    {
        Running = 0,
        Finished = 1,
        Failed = 2,
        Unreachable = 3,
        Removed = 4
    }
}
