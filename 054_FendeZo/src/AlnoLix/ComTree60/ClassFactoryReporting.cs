/*
 * Declares an empty internal class that can only be constructed from within its assembly or from a
 * subclass.
 */
#region library imports
using AlnoLix.Tools;
using AlnoLix.Tools.Database;
using AlnoLix.Tools.Tools;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Replication;
#endregion

namespace AlnoLix.ComTree60
{
internal class ClassFactoryReporting
{
  protected internal ClassFactoryReporting()
  {}
}
}
