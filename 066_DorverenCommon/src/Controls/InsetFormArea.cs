/*
 * Content control for a form area whose background rectangle is filled from ColorHelper each time
 * the template is applied. Its two scroll bar visibility properties, both Hidden by default, are
 * not read in this class's code.
 */
using System.Windows;
using System.Windows.Controls;

namespace Dorveren.Common.Controls
{
    public class InsetFormArea : ContentControl
    {
        public static readonly DependencyProperty HorizontalScrollBarVisibilityProperty =
            DependencyProperty.Register("HorizontalScrollBarVisibility",
            typeof(ScrollBarVisibility), typeof(InsetFormArea), new PropertyMetadata(ScrollBarVisibility.Hidden));

        public static readonly DependencyProperty VerticalScrollBarVisibilityProperty =
           DependencyProperty.Register("VerticalScrollBarVisibility",
           typeof(ScrollBarVisibility), typeof(InsetFormArea), new PropertyMetadata(ScrollBarVisibility.Hidden));

        public InsetFormArea()
        {
            DefaultStyleKey = typeof(InsetFormArea);
        }

        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();
            UpdateColor();
        }

        /// <summary>
        /// Looks up the template's "background__color" rectangle and fills it with the brush
        /// ColorHelper returns for the current form background. Because it is public, callers can
        /// run it again to repaint, but only after a template containing that part has been
        /// applied.
        /// </summary>
        public void UpdateColor()
        {
            var formColor = GetTemplateChild("background__color") as System.Windows.Shapes.Rectangle;
            formColor.Fill = Helpers.ColorHelper.GetCurrentFormBackgroundColor();
        }

        public ScrollBarVisibility HorizontalScrollBarVisibility
        {
            get { return (ScrollBarVisibility)GetValue(HorizontalScrollBarVisibilityProperty); }
            set { SetValue(HorizontalScrollBarVisibilityProperty, value); }
        }

        public ScrollBarVisibility VerticalScrollBarVisibility
        {
            get { return (ScrollBarVisibility)GetValue(VerticalScrollBarVisibilityProperty); }
            set { SetValue(VerticalScrollBarVisibilityProperty, value); }
        }
    }
}
