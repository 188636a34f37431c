/*
 * Callback interface that receives the name of a changed database.
 */
namespace Torvodex.Reporting.Forms.EditDatabaseAlias
{
  internal interface IDatabaseSubControlCallback
  {
    void OnDatabaseChanged(string name);
  }
}
