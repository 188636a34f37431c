/*
 * Seven preference values, 0 to 6: smaller or larger, true-colour, XP, unqualified, or Any.
 */
namespace Agora.Common.Base
{
    public enum CommonIconManagerPreferredStyle : int
    {
        SmallerTrueColour = 0,
        LargerTrueColour = 1,
        SmallerXp = 2,
        LargerXp = 3,
        Smaller = 4,
        Larger = 5,
        Any = 6,
    }
}
