/*
 * Builds a LogOut command for one session key, passing empty strings for the other two base
 * arguments, and exposes the base Xml publicly.
 */
#region Using directives.


#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
  public sealed class LogOutCommand : Command
  {
    public LogOutCommand(string sSessionKey)
      : base(sSessionKey, string.Empty, string.Empty)
    {
      this.m_sCommandId = "LogOut";
    }

    public string Xml { get { return base.Xml; } }
  }
}
