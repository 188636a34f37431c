/*
 * Common contract of database sub-controls: a server name, an unsaved-change flag, and an
 * UpdateData method returning bool.
 */
namespace Torvodex.Reporting.Forms.EditDatabaseAlias
{
  internal interface IDatabaseSubControl
  {
    string ServerName
    {
      get;
    }

    bool IsDirty
    {
      get;
    }

    bool UpdateData();
  }
}
