#region Using directives.
using System.Runtime.Serialization;
#endregion Using directives.

namespace Torvodex.onVision.WebServices.Services.Faults
{
  /// <summary>
  /// Base of the faults the Scheduled-Tasks service declares; carries the message for the client.
  /// </summary>
  [DataContract]
  [KnownType(typeof(UserIsNotLoggedInFault))]
  [KnownType(typeof(UnhandledServiceFault))]
  [KnownType(typeof(CommandExecutionFault))]
  public class ScheduledTasksServiceFault
  {
    [DataMember]
    public string Message { get; set; }
  }

  /// <summary>An exception that the service did not expect.</summary>
  [DataContract]
  public sealed class UnhandledServiceFault : ScheduledTasksServiceFault
  {
    public UnhandledServiceFault(System.Exception exception)
    {
      this.Message = exception == null ? string.Empty : exception.Message;
    }
  }

  /// <summary>An engine command that failed: what was done and the engine's error.</summary>
  [DataContract]
  public sealed class CommandExecutionFault : ScheduledTasksServiceFault
  {
    public CommandExecutionFault(string message, string errorDescription)
    {
      this.Message = string.IsNullOrEmpty(errorDescription) ? message : message + " " + errorDescription;
    }
  }
}
