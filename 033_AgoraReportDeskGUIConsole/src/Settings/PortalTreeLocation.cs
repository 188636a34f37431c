/*
 * Setting for which side of the portal its tree is placed.
 */
using System;

namespace Agora.ReportDesk.GUI.Console.Settings
{
    public enum PortalTreeLocation
    {
        Left,
        Right
    }
}
