/*
 * A navigation button that switches between the ChildLoaded and ChildUnloaded visual states
 * whenever its IsChildLoaded property changes, and that uses its own default style.
 */
using System.Windows;

namespace Dorveren.Common.Navigation
{
    public class NavBarButton : NavItemBase
    {
        /// <summary>
        /// No default value is given, so the property starts false and the callback runs only on a
        /// real change; an initial false therefore applies no visual state until the value has been
        /// true once.
        /// </summary>
        public static readonly DependencyProperty IsChildLoadedProperty = DependencyProperty.Register("IsChildLoaded", typeof(bool), typeof(NavBarButton), new PropertyMetadata(OnIsChildLoadedPropertyChanged));

        public NavBarButton()
            : base()
        {
            this.DefaultStyleKey = typeof(NavBarButton);
        }

        public bool IsChildLoaded
        {
            get
            {
                return (bool)GetValue(IsChildLoadedProperty);
            }
            set
            {
                SetValue(IsChildLoadedProperty, value);
            }
        }

        private static void OnIsChildLoadedPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            NavBarButton navBarButton = d as NavBarButton;

            if (navBarButton.IsChildLoaded)
            {
                // Passing false for useTransitions makes the state switch immediately, without
                // animated transitions.
                VisualStateManager.GoToState(navBarButton, "ChildLoaded", false);
            }
            else
            {
                VisualStateManager.GoToState(navBarButton, "ChildUnloaded", false);
            }
        }
    }
}
