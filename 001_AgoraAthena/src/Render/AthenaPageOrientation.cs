/*
 * Page orientation choices: Portrait is zero and the default, Landscape is one.
 */
namespace Agora.Athena.Render
{
    public enum AthenaPageOrientation
    {
        Portrait,
        Landscape
    }
}
