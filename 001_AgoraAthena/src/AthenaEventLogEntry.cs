/*
 * Pairs a log message with the local time the entry was built.
 */
using System;

namespace Agora.Athena
{
  public struct AthenaEventLogEntry
  {
    public string Message;
    public DateTime Time;

    public AthenaEventLogEntry(string message)
    {
      Message = message;
      Time = DateTime.Now;
    }
  }
}
