/*
 * Three-way setting for portal JavaScript: automatic, forced on or forced off.
 */
using System;

namespace Agora.ReportDesk.GUI.Console.Settings
{
    public enum PortalJavaScriptSupport
    {
        Auto,
        Enabled,
        Disabled
    }
}
