/*
 * Toggle button with an ExpanderButtonVisibility property (default Visible) that FieldSet sets and
 * this class's code never reads. It derives from the themed ToggleButton in this namespace, so
 * base.OnApplyTemplate runs that class's template part lookup and colour setup.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Media.Animation;

namespace Dorveren.Common.Controls
{
    public class ExpanderButton : ToggleButton
    {
        public static readonly DependencyProperty ExpanderButtonVisibilityProperty =
            DependencyProperty.Register("ExpanderButtonVisibility",
            typeof(Visibility), typeof(ExpanderButton), new PropertyMetadata(Visibility.Visible));

        public ExpanderButton()
        {
            DefaultStyleKey = typeof(ExpanderButton);
        }

        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();
        }

        public Visibility ExpanderButtonVisibility
        {
            get { return (Visibility)GetValue(ExpanderButtonVisibilityProperty); }
            set { SetValue(ExpanderButtonVisibilityProperty, value); }
        }
    }
}
