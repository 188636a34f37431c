/*
 * Options for what a clear removes: everything, contents, formats or comments.
 */
namespace Agora.Athena.Datasources
{
    public enum AthenaClearOptions
    {
        All,
        Contents,
        Format,
        Comments
    }
}
