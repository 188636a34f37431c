/*
 * Button that shows one of a fixed set of icons by moving into the visual state named after its
 * IconImage value; for example, Save goes to "SaveIcon". The state is chosen once, when the
 * template is applied.
 */
using System.Windows;

namespace Dorveren.Common.Controls
{
    public class IconButton : StandardButton
    {
        /// <summary>
        /// Registered with null metadata, so there is no change callback. A new IconImage set after
        /// the template is applied does not switch the state in this class.
        /// </summary>
        public static readonly DependencyProperty IconImageProperty =
            DependencyProperty.Register("IconImage", typeof(IconImageOption), typeof(IconButton), null);
        public IconButton()
        {
            DefaultStyleKey = typeof(IconButton);
        }

        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();
            UpdateStyle(this);
        }

        public IconImageOption IconImage
        {
            get { return (IconImageOption)GetValue(IconImageProperty); }
            set { SetValue(IconImageProperty, value); }
        }

        /// <summary>
        /// Each state name must exist in the template's visual state groups. GoToState is called
        /// with transitions off, so the switch is immediate.
        /// </summary>
        private static void UpdateStyle(IconButton control)
        {
            if (control == null)
            {
                return;
            }

            // A value with no case here leaves the control in whatever visual state it already
            // had.
            switch (control.IconImage)
            {
                case IconImageOption.Blank:
                    VisualStateManager.GoToState(control, "BlankIcon", false);
                    break;
                case IconImageOption.New:
                    VisualStateManager.GoToState(control, "NewIcon", false);
                    break;
                case IconImageOption.Print:
                    VisualStateManager.GoToState(control, "PrintIcon", false);
                    break;
                case IconImageOption.Save:
                    VisualStateManager.GoToState(control, "SaveIcon", false);
                    break;
                case IconImageOption.Delete:
                    VisualStateManager.GoToState(control, "DeleteIcon", false);
                    break;
                case IconImageOption.Discard:
                    VisualStateManager.GoToState(control, "DiscardIcon", false);
                    break;
                case IconImageOption.Refresh:
                    VisualStateManager.GoToState(control, "RefreshIcon", false);
                    break;
                case IconImageOption.Duplicate:
                    VisualStateManager.GoToState(control, "DuplicateIcon", false);
                    break;
                case IconImageOption.Help:
                    VisualStateManager.GoToState(control, "HelpIcon", false);
                    break;
            }
        }
    }
}
