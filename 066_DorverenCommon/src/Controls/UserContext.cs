namespace Dorveren.Common.Controls
{
    /// <summary>
    /// The signed-in user's display settings that the themed controls read.
    /// </summary>
    public static class UserContext
    {
        private static ColorThemes colorTheme = ColorThemes.Blue;

        public static ColorThemes ColorTheme
        {
            get { return colorTheme; }
            set { colorTheme = value; }
        }
    }
}
