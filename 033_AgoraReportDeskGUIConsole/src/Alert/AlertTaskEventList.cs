/*
 * Callback signatures for one alert task event and for whole-list changes.
 */
using System;
using Agora.Common.Schedule;

namespace Agora.ReportDesk.GUI.Console.Alert
{
    public delegate void AlertTaskEventHandler(AlertTaskEvent e);
    public delegate void AlertTaskEventListHandler();

}
