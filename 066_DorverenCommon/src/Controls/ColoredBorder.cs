/*
 * Content control whose templated Border takes its background from
 * ColorHelper.GetCurrentFormBackgroundColor. Its CornerRadius defaults to 2.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Media;
using System.Windows.Media.Animation;

namespace Dorveren.Common.Controls
{
    public class ColoredBorder:ContentControl
    {
        /// <summary>
        /// Set only in OnApplyTemplate, so UpdateColor must not be called before the template has
        /// been applied.
        /// </summary>
        Border border;
        public ColoredBorder()
        {
            this.DefaultStyleKey = typeof(ColoredBorder);
        }
        public static readonly DependencyProperty CornerRadiusProperty = DependencyProperty.Register("CornerRadius",
                                                                                  typeof(CornerRadius),
                                                                                  typeof(ColoredBorder),
                                                                                  new PropertyMetadata(new CornerRadius(2)));

        public CornerRadius CornerRadius
        {
            get { return (CornerRadius)GetValue(CornerRadiusProperty); }
            set { SetValue(CornerRadiusProperty, value); }
        }
        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();
            border = (Border)this.GetTemplateChild("border");
            UpdateColor();

        }
        /// <summary>
        /// Public so callers can re-read the current form color and repaint after that color
        /// changes. The color is fetched again on each call.
        /// </summary>
        public void UpdateColor() 
        {
            border.Background = Helpers.ColorHelper.GetCurrentFormBackgroundColor();
        }
    }
}
