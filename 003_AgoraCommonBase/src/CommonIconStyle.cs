/*
 * Eight icon styles, true-colour and XP, at sizes 16 to 48; AppendIconDictionary casts indexes 0–7
 * here, so values stay contiguous.
 */
namespace Agora.Common.Base
{
    public enum CommonIconStyle : int
    {
        TrueColour16 = 0,
        TrueColour24 = 1,
        TrueColour32 = 2,
        TrueColour48 = 3,
        Xp16 = 4,
        Xp24 = 5,
        Xp32 = 6,
        Xp48 = 7,
    }
}
