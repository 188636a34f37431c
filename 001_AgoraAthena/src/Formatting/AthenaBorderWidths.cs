/*
 * Three border thicknesses; Thin is the default zero value.
 */
namespace Agora.Athena.Formatting
{
    public enum AthenaBorderWidths
    {
        Thin, 
        Medium, 
        Thick
    }
}
