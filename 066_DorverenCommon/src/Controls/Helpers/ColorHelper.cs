/*
 * Builds brushes from "#AARRGGBB" hex strings and maps each ColorThemes value to a header gradient
 * and a form background color. GetColorFromHex and GetSolidColorBrushFromHex do the hex parsing;
 * both gradient overloads call GetColorFromHex for their two stops, and the theme methods feed
 * fixed hex literals into them. GetCurrentModuleHeaderColor and GetCurrentFormBackgroundColor read
 * the shared UserContext.ColorTheme, so their result follows whatever theme is set there at call
 * time. Each call returns a new brush.
 */
using System;
using System.Windows;
using System.Windows.Media;

namespace Dorveren.Common.Controls.Helpers
{
    public static class ColorHelper
    {
        /// <summary>
        /// Reads four two-character hex fields at indexes 1, 3, 5 and 7 as alpha, red, green and
        /// blue, skipping the leading character; e.g. "#FF062989" gives A=255, R=6, G=41, B=137.
        /// Strings shorter than nine characters throw ArgumentOutOfRangeException, and non-hex
        /// digits throw FormatException.
        /// </summary>
        public static SolidColorBrush GetSolidColorBrushFromHex(string myColor) 
        {
            return new SolidColorBrush(Color.FromArgb(
                        Convert.ToByte(myColor.Substring(1, 2), 16), 
                        Convert.ToByte(myColor.Substring(3, 2), 16), 
                        Convert.ToByte(myColor.Substring(5, 2), 16), 
                        Convert.ToByte(myColor.Substring(7, 2), 16)));          
        }

        /// <summary>
        /// Parses the same way as GetSolidColorBrushFromHex but returns the Color itself, which the
        /// gradient and theme methods need for GradientStop and brush Color values.
        /// </summary>
        public static Color GetColorFromHex(string myColor)
        {
            return Color.FromArgb(
                        Convert.ToByte(myColor.Substring(1, 2), 16),
                        Convert.ToByte(myColor.Substring(3, 2), 16),
                        Convert.ToByte(myColor.Substring(5, 2), 16),
                        Convert.ToByte(myColor.Substring(7, 2), 16));          
        }

        public static LinearGradientBrush GetLinearGradientBrush(string color1, string color2)
        {
            LinearGradientBrush linearGradientBrush = new LinearGradientBrush();
            // StartPoint (0,1) to EndPoint (0,0) in the brush's relative coordinates runs from
            // bottom to top. color1 at offset 0 therefore sits at the bottom edge and color2 at
            // offset 1 at the top.
            linearGradientBrush.StartPoint = new Point(0, 1);
            linearGradientBrush.EndPoint = new Point(0, 0);
            linearGradientBrush.GradientStops.Add(new GradientStop() { Color = Dorveren.Common.Controls.Helpers.ColorHelper.GetColorFromHex(color1), Offset = 0 });
            linearGradientBrush.GradientStops.Add(new GradientStop() { Color = Dorveren.Common.Controls.Helpers.ColorHelper.GetColorFromHex(color2), Offset = 1 });
            return linearGradientBrush;
        }

        public static LinearGradientBrush GetCurrentModuleHeaderColor()
        {
            // This initial brush is replaced in every case, default included, so the method always
            // returns a GetLinearGradientBrush result.
            var currentModuleHeaderColor = new LinearGradientBrush();           

            switch (Dorveren.Common.Controls.UserContext.ColorTheme)
            { 
                // Silver and SilverLow share one gradient, and the default case repeats the Blue
                // pair, so an unlisted theme value looks the same as Blue.
                case ColorThemes.Silver:
                    currentModuleHeaderColor = Dorveren.Common.Controls.Helpers.ColorHelper.GetLinearGradientBrush("#FF333333", "#FF777777");
                    break;
                case ColorThemes.SilverLow:
                    currentModuleHeaderColor = Dorveren.Common.Controls.Helpers.ColorHelper.GetLinearGradientBrush("#FF333333", "#FF777777");
                    break;
                case ColorThemes.Blue:
                    currentModuleHeaderColor = Dorveren.Common.Controls.Helpers.ColorHelper.GetLinearGradientBrush("#FF062989", "#FF6a7fb8");
                    break;
                case ColorThemes.Turquoise:
                    currentModuleHeaderColor = Dorveren.Common.Controls.Helpers.ColorHelper.GetLinearGradientBrush("#FF316161", "#FF56949e");
                    break;
                case ColorThemes.Green:
                    currentModuleHeaderColor = Dorveren.Common.Controls.Helpers.ColorHelper.GetLinearGradientBrush("#FF91b228", "#FF384901");
                    break;
                case ColorThemes.Yellow:
                    // Yellow uses the four-argument overload; with stops at 0.25 and 1, the bottom
                    // quarter is solid #FF996600 and the blend to #FFffcc33 spans the rest.
                    currentModuleHeaderColor = Dorveren.Common.Controls.Helpers.ColorHelper.GetLinearGradientBrush("#FF996600", 0.25, "#FFffcc33", 1);
                    break;
                case ColorThemes.Brown:
                    currentModuleHeaderColor = Dorveren.Common.Controls.Helpers.ColorHelper.GetLinearGradientBrush("#FF663300", "#FFba8b08");
                    break;
                case ColorThemes.Orange:
                    currentModuleHeaderColor = Dorveren.Common.Controls.Helpers.ColorHelper.GetLinearGradientBrush("#FFcc4400", "#FFdb843c");
                    break;
                case ColorThemes.Rose:
                    currentModuleHeaderColor = Dorveren.Common.Controls.Helpers.ColorHelper.GetLinearGradientBrush("#FFba3108", "#FFd86b5a");
                    break;
                case ColorThemes.Red:
                    currentModuleHeaderColor = Dorveren.Common.Controls.Helpers.ColorHelper.GetLinearGradientBrush("#FF580000", "#FF990000");
                    break;
                case ColorThemes.Purple:
                    currentModuleHeaderColor = Dorveren.Common.Controls.Helpers.ColorHelper.GetLinearGradientBrush("#FF330066", "#FF8877ac");
                    break;
                default:
                    currentModuleHeaderColor = Dorveren.Common.Controls.Helpers.ColorHelper.GetLinearGradientBrush("#FF062989", "#FF6a7fb8");
                    break;
           }
            return currentModuleHeaderColor;
        }

        /// <summary>
        /// Uses the same bottom-to-top layout as the two-argument overload, but the GradientStop
        /// offsets are taken from the caller as given.
        /// </summary>
        public static LinearGradientBrush GetLinearGradientBrush(string color1, double offset1, string color2, double offset2)
        {
            LinearGradientBrush linearGradientBrush = new LinearGradientBrush();
            linearGradientBrush.StartPoint = new Point(0, 1);
            linearGradientBrush.EndPoint = new Point(0, 0);
            linearGradientBrush.GradientStops.Add(new GradientStop() { Color = Dorveren.Common.Controls.Helpers.ColorHelper.GetColorFromHex(color1), Offset = offset1 });
            linearGradientBrush.GradientStops.Add(new GradientStop() { Color = Dorveren.Common.Controls.Helpers.ColorHelper.GetColorFromHex(color2), Offset = offset2 });
            return linearGradientBrush;
        }

        /// <summary>
        /// Reads the shared UserContext.ColorTheme at call time and delegates to
        /// GetThemeBackgroundColor.
        /// </summary>
        public static SolidColorBrush GetCurrentFormBackgroundColor()
        {
            return GetThemeBackgroundColor(UserContext.ColorTheme);
        }

        public static SolidColorBrush GetThemeBackgroundColor(ColorThemes colorTheme)
        {
            // A new brush is made on each call, so a caller that changes its Color does not affect
            // brushes handed out earlier.
            var backgroundColor = new SolidColorBrush();
          
            switch (colorTheme)
            {
                // As with the header gradient, Silver and SilverLow share a value, and default
                // repeats Blue's color.
                case ColorThemes.Silver:
                    backgroundColor.Color = Dorveren.Common.Controls.Helpers.ColorHelper.GetColorFromHex("#FFdbdbdb");
                    break;
                case ColorThemes.SilverLow:
                    backgroundColor.Color = Dorveren.Common.Controls.Helpers.ColorHelper.GetColorFromHex("#FFdbdbdb");
                    break;
                case ColorThemes.Blue:
                    backgroundColor.Color = Dorveren.Common.Controls.Helpers.ColorHelper.GetColorFromHex("#FFe1e5f1");
                    break;
                case ColorThemes.Turquoise:
                    backgroundColor.Color = Dorveren.Common.Controls.Helpers.ColorHelper.GetColorFromHex("#FFd5e5e5");
                    break;
                case ColorThemes.Green:
                    backgroundColor.Color = Dorveren.Common.Controls.Helpers.ColorHelper.GetColorFromHex("#FFe6eeb7");
                    break;
                case ColorThemes.Yellow:
                    backgroundColor.Color = Dorveren.Common.Controls.Helpers.ColorHelper.GetColorFromHex("#FFfff7d1");
                    break;
                case ColorThemes.Brown:
                    backgroundColor.Color = Dorveren.Common.Controls.Helpers.ColorHelper.GetColorFromHex("#FFf0e9bf");
                    break;
                case ColorThemes.Orange:
                    backgroundColor.Color = Dorveren.Common.Controls.Helpers.ColorHelper.GetColorFromHex("#FFfff6dd");
                    break;
                case ColorThemes.Rose:
                    backgroundColor.Color = Dorveren.Common.Controls.Helpers.ColorHelper.GetColorFromHex("#FFe5e5e5");
                    break;
                case ColorThemes.Red:
                    backgroundColor.Color = Dorveren.Common.Controls.Helpers.ColorHelper.GetColorFromHex("#FFd9d9ce");
                    break;
                case ColorThemes.Purple:
                    backgroundColor.Color = Dorveren.Common.Controls.Helpers.ColorHelper.GetColorFromHex("#FFdcd6e5");
                    break;

                default:
                    backgroundColor.Color = Dorveren.Common.Controls.Helpers.ColorHelper.GetColorFromHex("#FFe1e5f1");
                    break;

            }
            return backgroundColor;
        }
    }
}
