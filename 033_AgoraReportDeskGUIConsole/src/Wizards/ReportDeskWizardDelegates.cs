using System;

namespace Agora.ReportDesk.GUI.Console.Wizards
{
    /// <summary>
    /// Callback signatures for wizard progress, current message, log lines and publish completion.
    /// </summary>
    public delegate void UpdateProgressHandler(int value);
    public delegate void UpdateCurrentMessageHandler(string value);
    public delegate void AppendLogHandler(string value);
    public delegate void PublishComplete();
}
