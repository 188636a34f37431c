/*
 * Defines a serializable service fault whose message is fixed at construction to the not-logged-in
 * text from the string resources.
 */
#region Using directives.
using System.Runtime.Serialization;
#endregion Using directives.

namespace Torvodex.onVision.WebServices.Services.Faults
{
  [DataContract]
  public sealed class UserIsNotLoggedInFault : ScheduledTasksServiceFault
  {
    public UserIsNotLoggedInFault()
      : base()
    {
      this.Message = Resources.Strings.EXCEPTION_USER_IS_NOT_LOGGED_IN;
    }
  }
}
