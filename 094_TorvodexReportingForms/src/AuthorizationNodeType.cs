/*
 * Kinds of node in an authorization tree: user, role or group.
 */
namespace Torvodex.Reporting.Forms
{
  internal enum AuthorizationNodeType
  {
    User = 0,
    Role = 1,
    Group = 2
  }
}
