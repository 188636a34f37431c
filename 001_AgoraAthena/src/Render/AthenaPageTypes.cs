/*
 * Page sizes numbered from one: A4 is 1, A5 is 2, A3 is 3 and Letter is 4, so a default zero
 * matches no named member.
 */
namespace Agora.Athena.Render
{
    public enum AthenaPageTypes
    {
        A4=1,
        A5,
        A3,
        Letter
    }
}
