/*
 * Toggle button painted in code. When the template is applied, it finds its Background and
 * mouseOverBackground borders and its text block, adopts the shared UserContext.ColorTheme, and
 * fills both borders with vertical gradients chosen for that theme, repainting whenever ColorTheme
 * changes. Flags square off the left or right corners and show divider images, so several buttons
 * can sit side by side as one strip. Painting needs the template parts, so nothing is painted
 * until OnApplyTemplate has run.
 */
using System.Net;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Media;
using System.Windows.Media.Animation;
using Dorveren.Common.Controls.Helpers;

namespace Dorveren.Common.Controls
{
    public class ToggleButton : System.Windows.Controls.Primitives.ToggleButton
    {
        /// <summary>
        /// Defaults to Blue; the change callback repaints, but only once the template parts have
        /// been found.
        /// </summary>
        public static readonly DependencyProperty ColorThemeProperty =
         DependencyProperty.Register("ColorTheme",
         typeof(ColorThemes), typeof(ToggleButton), new PropertyMetadata(ColorThemes.Blue, OnColorChanged));

        /// <summary>
        /// The corner and divider flags are read only in OnApplyTemplate, so changing them
        /// afterwards has no effect until the template is applied again.
        /// </summary>
        public static readonly DependencyProperty HideLeftCornersProperty =
        DependencyProperty.Register("HideLeftCorners",
        typeof(bool), typeof(ToggleButton), new PropertyMetadata(false));

        public static readonly DependencyProperty HideRightCornersProperty =
        DependencyProperty.Register("HideRightCorners",
        typeof(bool), typeof(ToggleButton), new PropertyMetadata(false));

        public static readonly DependencyProperty LeftDividerVisibilityProperty =
        DependencyProperty.Register("LeftDividerVisibility",
        typeof(Visibility), typeof(ToggleButton), new PropertyMetadata(Visibility.Collapsed));

        public static readonly DependencyProperty RightDividerVisibilityProperty =
        DependencyProperty.Register("RightDividerVisibility",
        typeof(Visibility), typeof(ToggleButton), new PropertyMetadata(Visibility.Collapsed));

        /// <summary>
        /// Template parts painted by UpdateColor; they stay null until OnApplyTemplate runs.
        /// </summary>
        private Border background;
        private TextBlock textBlock;
        private Border mouseOverBackground;

        public ToggleButton()
        {
            DefaultStyleKey = typeof(ToggleButton);
        }

        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();

            // Direct casts: the template must supply elements with these names and types.
            // mouseOverBackground is the only one that UpdateColor treats as optional.
            background = (Border)GetTemplateChild("Background");
            mouseOverBackground = (Border)GetTemplateChild("mouseOverBackground");
            textBlock = (TextBlock)GetTemplateChild("TextPresenter");

            // Update Color 
            UpdateColor(this);
            // The first UpdateColor call paints with the current ColorTheme because this
            // assignment repaints only when the shared theme differs from it. Together the two
            // calls make sure the borders end up in the shared theme. Any ColorTheme set in markup
            // is replaced here.
            ColorTheme = UserContext.ColorTheme;

            // The three blocks run in order, so with both flags set the third one wins: square
            // corners everywhere and a border of (0, 1, 0, 1), with no left or right edge. Because
            // they run after the colour calls, they also replace the thickness of 1 that the
            // SilverLow theme sets.
            if (HideLeftCorners)
            {
                // A corner radius of (0, 3, 3, 0) keeps rounding on the right only, and a
                // thickness of (0, 1, 1, 1) drops the left edge.
                background.CornerRadius = new CornerRadius(0, 3, 3, 0);
                background.BorderThickness = new Thickness(0, 1, 1, 1);
                mouseOverBackground.CornerRadius = new CornerRadius(0, 3, 3, 0);
                mouseOverBackground.BorderThickness = new Thickness(0, 1, 1, 1);
            }
            if (HideRightCorners)
            {
                background.CornerRadius = new CornerRadius(3, 0, 0, 3);
                background.BorderThickness = new Thickness(1, 1, 0, 1);
                mouseOverBackground.CornerRadius = new CornerRadius(3, 0, 0, 3);
                mouseOverBackground.BorderThickness = new Thickness(1, 1, 0, 1);
            }
            if (HideRightCorners && HideLeftCorners)
            {
                background.CornerRadius = new CornerRadius(0, 0, 0, 0);
                background.BorderThickness = new Thickness(0, 1, 0, 1);
                mouseOverBackground.CornerRadius = new CornerRadius(0, 0, 0, 0);
                mouseOverBackground.BorderThickness = new Thickness(0, 1, 0, 1);
            }
            // Dividers are only ever switched on here, never off, and each divider part is looked
            // up only when its flag is set.
            if (RightDividerVisibility == Visibility.Visible)
            {
                var RightDivider = (System.Windows.Controls.Image)GetTemplateChild("RightDivider");
                RightDivider.Visibility = Visibility.Visible;
            }
            if (LeftDividerVisibility == Visibility.Visible)
            {
                var LeftDivider = (System.Windows.Controls.Image)GetTemplateChild("LeftDivider");
                LeftDivider.Visibility = Visibility.Visible;
            }
        }

        public ColorThemes ColorTheme
        {
            get { return (ColorThemes)GetValue(ColorThemeProperty); }
            set { SetValue(ColorThemeProperty, value); }
        }

        /// <summary>
        /// Runs on every actual ColorTheme change; before the template is applied, the early return
        /// in UpdateColor makes it do nothing.
        /// </summary>
        public static void OnColorChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            ToggleButton ctrl = (ToggleButton)d;
            ctrl.UpdateColor(ctrl);
        }

        /// <summary>
        /// Public entry point so callers can repaint without changing ColorTheme.
        /// </summary>
        public void UpdateColor()
        {
            UpdateColor(this);
        }

        // set back ground color according to property ColorTheme
        private void UpdateColor(ToggleButton control)
        {
            // Returns early until the Background part exists. The mouse-over part is optional and
            // checked in each case, while textBlock is used only by SilverLow.
            if (control == null || control.background == null)
            {
                return;
            }

            // Each theme sets two brushes from GetLinearGradientBrush, one for the normal
            // background and one for the mouse-over border, each built from a top colour and a
            // bottom colour.
            switch (control.ColorTheme)
            {
                case ColorThemes.Blue:
                    control.background.Background = GetLinearGradientBrush("#ff6a7fb8", "#ff062989");
                    if (mouseOverBackground != null)
                    {
                        control.mouseOverBackground.Background = GetLinearGradientBrush("#ff0739cd", "#ff041952");
                    }
                    break;
                case ColorThemes.Brown:
                    control.background.Background = GetLinearGradientBrush("#ffba8b08", "#ff663300");
                    if (mouseOverBackground != null)
                    {
                        control.mouseOverBackground.Background = GetLinearGradientBrush("#ff996500", "#ff3f2000");
                    }
                    break;
                case ColorThemes.Green:
                    control.background.Background = GetLinearGradientBrush("#ff91b228", "#ff384901");
                    if (mouseOverBackground != null)
                    {
                        control.mouseOverBackground.Background = GetLinearGradientBrush("#ff007200", "#ff013101");
                    }
                    break;
                case ColorThemes.Orange:
                    control.background.Background = GetLinearGradientBrush("#ffdb843c", "#ffcc4400");
                    if (mouseOverBackground != null)
                    {
                        control.mouseOverBackground.Background = GetLinearGradientBrush("#ffe05c04", "#ff5a2d00");
                    }
                    break;
                case ColorThemes.Purple:
                    control.background.Background = GetLinearGradientBrush("#ff8877ac", "#ff330066");
                    if (mouseOverBackground != null)
                    {
                        control.mouseOverBackground.Background = GetLinearGradientBrush("#ff4f05ac", "#ff25004a");
                    }
                    break;
                case ColorThemes.Red:
                    control.background.Background = GetLinearGradientBrush("#ff990000", "#ff580000");
                    if (mouseOverBackground != null)
                    {
                        control.mouseOverBackground.Background = GetLinearGradientBrush("#ffce0303", "#ff3e0101");
                    }
                    break;
                case ColorThemes.Rose:
                    control.background.Background = GetLinearGradientBrush("#ffd86b5a", "#ffba3108");
                    if (mouseOverBackground != null)
                    {
                        control.mouseOverBackground.Background = GetLinearGradientBrush("#ffc7432f", "#ff530404");
                    }
                    break;
                case ColorThemes.Silver:
                    control.background.Background = GetLinearGradientBrush("#ff777777", "#ff333333");
                    if (mouseOverBackground != null)
                    {
                        control.mouseOverBackground.Background = GetLinearGradientBrush("#ffc1dad9", "#ff242424");
                    }
                    break;
                // SilverLow alone also sets a border brush, a border thickness of 1 and the text
                // colour, and it starts its gradient at offset 0.5. The other theme cases never
                // reset these, so after switching away from SilverLow the control keeps the values
                // set here.
                case ColorThemes.SilverLow:
                    control.background.Background = GetLinearGradientBrush("#ffffffff", "#ffcccccc", 0.5f);
                    control.background.BorderBrush = new SolidColorBrush(Color.FromArgb(255, 153, 153, 153));
                    control.background.BorderThickness = new Thickness(1);
                    textBlock.Foreground = new SolidColorBrush(Color.FromArgb(255, 85, 85, 85));
                    if (mouseOverBackground != null)
                    {
                        control.mouseOverBackground.Background = GetLinearGradientBrush("#ffc1dad9", "#ff242424");
                    }
                    break;
                case ColorThemes.Turquoise:
                    control.background.Background = GetLinearGradientBrush("#ff56949e", "#ff316161");
                    if (mouseOverBackground != null)
                    {
                        control.mouseOverBackground.Background = GetLinearGradientBrush("#ff03879c", "#ff003333");
                    }
                    break;
                case ColorThemes.Yellow:
                    control.background.Background = GetLinearGradientBrush("#ffffcc33", "#ff996600");

                    if (mouseOverBackground != null)
                    {
                        control.mouseOverBackground.Background = GetLinearGradientBrush("#ffd09d03", "#ff5f4002");
                    }
                    break;

                // Any value without its own case gets the same brushes as Blue.
                default:
                    control.background.Background = GetLinearGradientBrush("#ff6a7fb8", "#ff062989");
                    if (mouseOverBackground != null)
                    {
                        control.mouseOverBackground.Background = GetLinearGradientBrush("#ff0739cd", "#ff041952");
                    }
                    break;
            }
        }

        /// <summary>
        /// Builds a top-to-bottom gradient: StartPoint (0.5, 0) and EndPoint (0.5, 1) run down the
        /// centre, ColorHelper parses the colours from hex strings, and the whole brush is drawn at
        /// 70 percent opacity.
        /// </summary>
        private static LinearGradientBrush GetLinearGradientBrush(string color1, string color2, double offset = 0)
        {
            var linearGradientBrush = new LinearGradientBrush();
            linearGradientBrush.StartPoint = new Point(0.5, 0);
            linearGradientBrush.EndPoint = new Point(0.5, 1);
            linearGradientBrush.Opacity = 0.7;
            // The first stop sits at offset and the second at 1.0. With offset 0.5 the top half is
            // solid color1 and the blend fills only the lower half; with the default of 0 the
            // blend spans the full height.
            linearGradientBrush.GradientStops.Add(new GradientStop() { Color = ColorHelper.GetColorFromHex(color1), Offset = offset });
            linearGradientBrush.GradientStops.Add(new GradientStop() { Color = ColorHelper.GetColorFromHex(color2), Offset = 1.0 });
            return linearGradientBrush;
        }

        public bool HideLeftCorners
        {
            get { return (bool)GetValue(HideLeftCornersProperty); }
            set { SetValue(HideLeftCornersProperty, value); }
        }

        public bool HideRightCorners
        {
            get { return (bool)GetValue(HideRightCornersProperty); }
            set { SetValue(HideRightCornersProperty, value); }
        }

        public Visibility LeftDividerVisibility
        {
            get { return (Visibility)GetValue(LeftDividerVisibilityProperty); }
            set { SetValue(LeftDividerVisibilityProperty, value); }
        }

        public Visibility RightDividerVisibility
        {
            get { return (Visibility)GetValue(RightDividerVisibilityProperty); }
            set { SetValue(RightDividerVisibilityProperty, value); }
        }
    }
}
