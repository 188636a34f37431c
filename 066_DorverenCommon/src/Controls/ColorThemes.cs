namespace Dorveren.Common.Controls
{
    /// <summary>
    /// Colour themes that ToggleButton, StandardToolbar and ColorHelper paint with.
    /// </summary>
    public enum ColorThemes
    {
        Silver,
        SilverLow,
        Blue,
        Turquoise,
        Green,
        Yellow,
        Brown,
        Orange,
        Rose,
        Red,
        Purple
    }
}
