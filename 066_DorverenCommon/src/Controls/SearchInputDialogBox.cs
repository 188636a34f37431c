namespace Dorveren.Common.Controls
{
    #region using dirtictives

    using System.Windows;

    using System.Windows.Controls;
    using System.Windows.Controls.Primitives;
    using System.Windows.Data;

    #endregion

    /// <summary>
    /// Search Input Dialog box. Contains a text box for a search term and a checkbox to set this search as the 'default' search
    /// </summary>
    public class SearchInputDialogBox : DialogBox
    {
        /// <summary>
        /// Two-way bound to the template's "SetDefaultCheckBox" in OnApplyTemplate; defaults to
        /// false.
        /// </summary>
        public static readonly DependencyProperty SetAsDefaultProperty = DependencyProperty.Register("SetAsDefault", typeof(bool), typeof(SearchInputDialogBox), null);
        
        /// <summary>
        /// Default Constructor
        /// </summary>
        public SearchInputDialogBox()
        {
            // Overrides the base style key set in the DialogBox constructor, so this type uses its
            // own template.
            this.DefaultStyleKey = typeof(SearchInputDialogBox);
        }
        
        public bool SetAsDefault
        {
            get
            {
                return (bool) GetValue(SetAsDefaultProperty);
            }
            set
            {
                SetValue(SetAsDefaultProperty, value);
            }
        }

        public override void OnApplyTemplate()
        {
            // The base call runs first so the dialog layout and buttons exist before the checkbox
            // is bound. The template must contain "SetDefaultCheckBox", or the SetBinding call
            // throws on null.
            base.OnApplyTemplate();

            // Wire up IsChecked component to SetAsDefault Property
            var setChckBox = GetTemplateChild("SetDefaultCheckBox") as CheckBox;

            var b = new Binding();
            b.Path = new PropertyPath("SetAsDefault");
            b.Source = this;
            b.Mode = BindingMode.TwoWay;
            setChckBox.SetBinding(ToggleButton.IsCheckedProperty, b);
        }
    }
}
