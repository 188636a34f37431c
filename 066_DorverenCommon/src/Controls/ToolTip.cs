/*
 * Extends the platform ToolTip with an error mode: each time it opens, it shifts its horizontal
 * offset by alignment and sets BorderColor and BackgroundColor to either the standard or the error
 * brushes. The brushes are static and shared by every instance, and the standard background
 * gradient is built lazily on first use.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace Dorveren.Common.Controls
{
    /// <summary>Custom tooltip control</summary>
    public class ToolTip : System.Windows.Controls.ToolTip
    {
        /// <summary>Amount to offset the HorizontalOffset value</summary>
        private const int HorizontalOffsetValue = 16;

        /// <summary>Width of the tooltip</summary>
        private const int ToolTipWidth = 172;

        public static readonly DependencyProperty IsErrorToolTipProperty = DependencyProperty.Register("IsErrorToolTip", typeof(bool), typeof(ToolTip), new PropertyMetadata(false));
        public static readonly DependencyProperty BorderColorProperty = DependencyProperty.Register("BorderColor", typeof(Brush), typeof(ToolTip), new PropertyMetadata(new SolidColorBrush(Colors.White)));
        /// <summary>
        /// Reading StandardBackgroundColor here builds the gradient during static initialization;
        /// the brush is not replaced later because its backing field below has no initializer.
        /// </summary>
        public static readonly DependencyProperty BackgroundColorProperty = DependencyProperty.Register("BackgroundColor", typeof(Brush), typeof(ToolTip), new PropertyMetadata(StandardBackgroundColor));
        private static SolidColorBrush standardBorderColor = new SolidColorBrush(Colors.White);
        /// <summary>
        /// Error mode uses a light orange fill with a dark orange border; the standard border is
        /// white.
        /// </summary>
        private static SolidColorBrush errorBackgroundColor = new SolidColorBrush(Color.FromArgb(255, 246, 219, 204));
        private static SolidColorBrush errorBorderColor = new SolidColorBrush(Color.FromArgb(255, 210, 74, 0));
        private static LinearGradientBrush standardBackgroundColor;

        /// <summary>Initializes a new instance of the <see cref="ToolTip"/> class</summary>
        public ToolTip() : base()
        {
            this.DefaultStyleKey = typeof(ToolTip);
            this.Opened += new System.Windows.RoutedEventHandler(ToolTip_Opened);
            
        }

        /// <summary>Occurs when the tooltip is opened</summary>
        /// <param name="sender">Object that fired the event</param>
        /// <param name="e">Event data for the event.</param>
        private void ToolTip_Opened(object sender, System.Windows.RoutedEventArgs e)
        {
            // Left-aligned or centered tooltips move 16 units left; right-aligned ones move by 16
            // minus the 172 width, giving an offset of -156.
            var toolTip = sender as ToolTip;

            // Horizontal offset moves it left and right, we want it to 
            // point at the middle of the target control always
            if (!toolTip.HorizontalAlignment.Equals(HorizontalAlignment.Right))
            {
                toolTip.HorizontalOffset = -16.0;
            }
            else
            {
                toolTip.HorizontalOffset = -ToolTipWidth + HorizontalOffsetValue;
            }

            // Colors are reset on every open, so toggling IsErrorToolTip between openings takes
            // effect the next time the tooltip appears.
            if (toolTip.IsErrorToolTip)
            {
                this.BorderColor = errorBorderColor;
                this.BackgroundColor = errorBackgroundColor;
            }
            else
            {                        
                this.BorderColor =  standardBorderColor;
                this.BackgroundColor = StandardBackgroundColor;
            }
        }

        /// <summary>Gets the standard backgroundbrush</summary>
        static LinearGradientBrush StandardBackgroundColor
        {
            get
            {
                // The gradient runs top to bottom, white across the upper half and then fading to
                // light gray at the bottom; it is created once and returned to every later caller.
                if (standardBackgroundColor == null)
                {
                    standardBackgroundColor = new LinearGradientBrush();
                    standardBackgroundColor.StartPoint = new Point(0.5, 0);
                    standardBackgroundColor.EndPoint = new Point(0.5, 1);
                    GradientStopCollection gradientStops = new GradientStopCollection();
                    gradientStops.Add(new GradientStop { Color = Colors.White, Offset = 0 });
                    gradientStops.Add(new GradientStop { Color = Colors.White, Offset = .5 });
                    gradientStops.Add(new GradientStop { Color = Color.FromArgb(255, 204, 204, 204), Offset = 1 });
                    standardBackgroundColor.GradientStops = gradientStops;
                }
                return standardBackgroundColor;
            }
        }

        /// <summary>
        /// Read only when the tooltip opens, so setting it while the tooltip is open changes
        /// nothing until the next opening.
        /// </summary>
        public bool IsErrorToolTip
        {
            get { return (bool)GetValue(IsErrorToolTipProperty); }
            set { SetValue(IsErrorToolTipProperty, value); }
        }
                
        public Brush BorderColor
        {
            get { return (Brush)GetValue(BorderColorProperty); }
            set { SetValue(BorderColorProperty, value); }
        }

        public Brush BackgroundColor
        {
            get { return (Brush)GetValue(BackgroundColorProperty); }
            set { SetValue(BackgroundColorProperty, value); }
        }
    }
}
