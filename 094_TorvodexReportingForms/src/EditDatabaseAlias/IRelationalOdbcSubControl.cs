/*
 * Sub-control contract that also exposes a DSN string.
 */
namespace Torvodex.Reporting.Forms.EditDatabaseAlias
{
  internal interface IRelationalOdbcSubControl : IDatabaseSubControl
  {
    string DSN
    {
      get;
    }
  }
}
