/*
 * Internal callback type that is given a new formula string.
 */
namespace Agora.Athena.Datasources
{
    internal delegate void AthenaCellCleanUpHandler(string newFormula);
}
