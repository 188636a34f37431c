/*
 * Sub-control contract that also exposes a database name, for OLE DB connections.
 */
namespace Torvodex.Reporting.Forms.EditDatabaseAlias
{
  internal interface IRelationalOleDbSubControl : IDatabaseSubControl
  {
    string Database
    {
      get;
    }
  }
}
