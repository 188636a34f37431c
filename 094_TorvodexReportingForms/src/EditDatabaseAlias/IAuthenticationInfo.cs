/*
 * Supplies the user settings for a database alias through one getter.
 */
using Torvodex.Olap.ObjectModel;

namespace Torvodex.Reporting.Forms.EditDatabaseAlias
{
  internal interface IAuthenticationInfo
  {
    IDatabaseAliasUserSettings GetUserSettings();
  }
}
