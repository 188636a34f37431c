/*
 * Public callback type that carries the name of an updated named range.
 */
namespace Agora.Athena.Datasources
{
  public  delegate void AthenaNamedRangeUpdatedHandler(string name);
  
}
