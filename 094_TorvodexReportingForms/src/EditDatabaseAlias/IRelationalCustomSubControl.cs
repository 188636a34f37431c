/*
 * Sub-control contract that also exposes a connection string.
 */
namespace Torvodex.Reporting.Forms.EditDatabaseAlias
{
  internal interface IRelationalCustomSubControl : IDatabaseSubControl
  {
    string ConnectionString
    {
      get;
    }
  }
}
