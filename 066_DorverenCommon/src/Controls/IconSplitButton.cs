/*
 * Split button that shows an icon by entering the visual state named after IconImage; for example,
 * Print becomes "PrintIcon". Unlike IconButton, it updates both when the template is applied and
 * whenever IconImage changes afterwards.
 */
using System.Windows;

namespace Dorveren.Common.Controls
{
    public class IconSplitButton : SplitButton
    {
        /// <summary>
        /// The callback fires only when the value actually changes, so a control left at the
        /// default value depends on OnApplyTemplate to set its initial state.
        /// </summary>
        public static readonly DependencyProperty IconImageProperty =
            DependencyProperty.Register("IconImage", typeof(IconImageOption), typeof(IconSplitButton), new PropertyMetadata(IconImageChanged));

        public IconSplitButton()
        {
            DefaultStyleKey = typeof(IconSplitButton);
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
        /// The direct cast relies on d being an IconSplitButton, the owner type named in the
        /// registration above.
        /// </summary>
        public static void IconImageChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var control = (IconSplitButton)d;
            UpdateStyle(control);
        }

        /// <summary>
        /// When called before a template exists, GoToState finds no states and nothing changes; the
        /// later OnApplyTemplate call then applies the current value. Transitions are off, so the
        /// switch is immediate.
        /// </summary>
        public static void UpdateStyle(IconSplitButton control)
        {
            if (control == null)
            {
                return;
            }

            // Values without a case leave the current visual state unchanged.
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
