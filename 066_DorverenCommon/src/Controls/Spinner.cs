using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace Dorveren.Common.Controls
{
    /// <summary>
    /// Wraps a <see cref="NumericUpDown"/> and provides arrow buttons to increment and decrement the value.
    /// Additionally provides the ability to flag the control as fields are changed from a default value.  This
    /// is useful for highlighting the field once a user has changed its value to be different than the default.
    /// </summary>
    public class Spinner : NumericUpDown
    {
        private TextBox textBox;

        /// <summary>
        /// Dependency Property to control whether the control is displaying the "IsDirty" coloring state.  This
        /// will be bound to SmartPart fields that subscribe to this type.  A value of true means the display is
        /// enabled and the coloring will be applied to the control.
        /// </summary>
        public static readonly DependencyProperty DisplayDirtyFlagProperty = DependencyProperty.Register(
            "DisplayDirtyFlag",
            typeof(bool),
            typeof(Spinner),
            new PropertyMetadata(true, OnIsDirtyField));

        /// <summary>
        /// Dependency Property that controls whether the field is in a dirty state or not.
        /// </summary>
        public static readonly DependencyProperty IsDirtyProperty = DependencyProperty.Register(
            "IsDirty",
            typeof(bool),
            typeof(Spinner),
            new PropertyMetadata(false, OnIsDirtyField));

        /// <summary>
        /// Dependency Property that controls whether the control is required or not.  This will adjust the
        /// styling of the control to reflect the required state.
        /// </summary>
        public static readonly DependencyProperty IsRequiredProperty = DependencyProperty.Register(
            "IsRequired",
            typeof(bool),
            typeof(Spinner),
            new PropertyMetadata(OnIsRequiredChanged));

        /// <summary>
        /// Dependency Property drives whether the spinner is highlighted. A true value will highlight the text
        /// within the spinner.
        /// </summary>
        public static readonly DependencyProperty IsHighlightedProperty = DependencyProperty.Register(
            "IsHighlighted",
            typeof(bool),
            typeof(Spinner),
            new PropertyMetadata(OnIsHighlightedChanged));

        /// <summary>
        /// Dependency Property provides the ability to use a custom color to highlight value text within
        /// the spinner.
        /// </summary>
        public static readonly DependencyProperty HighlightColorProperty = DependencyProperty.Register(
            "HighlightColor",
            typeof(SolidColorBrush),
            typeof(Spinner),
            new PropertyMetadata(new SolidColorBrush(Colors.Black), OnHighlightColorChanged));

        /// <summary>
        /// Dependency property to handle <see cref="Watermark"/>.
        /// </summary>
        public static readonly DependencyProperty WatermarkProperty = DependencyProperty.Register(
            "Watermark",
            typeof(string),
            typeof(Spinner),
            new PropertyMetadata(string.Empty));

        /// <summary>
        /// Defined on Spinner itself; a change re-evaluates the required state and moves to
        /// ReadOnly or Normal.
        /// </summary>
        public static readonly DependencyProperty IsReadOnlyProperty = DependencyProperty.Register(
            "IsReadOnly",
            typeof(bool),
            typeof(Spinner),
            new PropertyMetadata(IsReadOnlyChanged));

        // Track whether change in value was caused by user action.  Used to control "IsDirty" state.
        private bool isUserAction = false;
        
        /// <summary>
        /// The required state is set once here and again on every IsEnabled change, because a
        /// required field shows "DisabledRequired" while disabled.
        /// </summary>
        public Spinner()
        {
            DefaultStyleKey = typeof(Spinner);

            UpdateIsRequired();
            IsEnabledChanged += (sender, e) =>
                                {
                                    UpdateIsRequired();
                                };
        }

        /// <summary>
        /// Adds a change event handler to monitor text changes to fields.  This is the mechanism that
        /// will actuate the IsDirty state of the control.
        /// </summary>
        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();

            // The template part "Text" is optional; without it, typing never marks the field as
            // user-changed, so only arrow clicks can make it dirty.
            textBox = (TextBox)GetTemplateChild("Text");

            if (textBox != null)
            {
                textBox.TextChanged += TextBox_TextChanged;
            }
        }

        protected override void OnGotFocus(RoutedEventArgs e)
        {
            base.OnGotFocus(e);
            VisualStateManager.GoToState(this, "Focused", false);
            if (textBox != null)
            {
                // The text box's own focus visual is always hidden, on both focus and blur, so
                // that only the spinner's Focused/Unfocused states show.
                textBox.FocusVisualElement.Visibility = Visibility.Collapsed;
            }
        }

        /// <summary>
        /// The flag is raised before the base call, so the value change this causes sees it and
        /// sets IsDirty.
        /// </summary>
        protected override void OnDecrement()
        {
            Focus();
            this.isUserAction = true;
            base.OnDecrement();
        }

        protected override void OnIncrement()
        {
            Focus();
            this.isUserAction = true;                        
            base.OnIncrement();
        }

        /// <summary>
        /// Any text change counts as user action, including changes the base control makes when it
        /// reformats the value. The flag is never reset, so any later value change also marks the
        /// field dirty.
        /// </summary>
        void TextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            this.isUserAction = true;
        }

        protected override void OnLostFocus(RoutedEventArgs e)
        {
            base.OnLostFocus(e);
            VisualStateManager.GoToState(this, "Unfocused", false);
            if (textBox != null)
            {
                textBox.FocusVisualElement.Visibility = Visibility.Collapsed;
            }
        }

        /// <summary>
        /// This is a memento property that the control's parent can subscribe to.  The container will update the
        /// "IsDirty" value depending on the display state.
        /// </summary>
        public bool DisplayDirtyFlag
        {
            get
            {
                return (bool)GetValue(DisplayDirtyFlagProperty);
            }
            set
            {
                SetValue(DisplayDirtyFlagProperty, value);
            }
        }

        /// <summary>
        /// Indicates that the field has been modified since the data was loaded.  This is used to display the
        /// dirty coloring on the control.
        /// </summary>
        public bool IsDirty
        {
            get
            {
                return (bool)GetValue(IsDirtyProperty);
            }
            set
            {
                SetValue(IsDirtyProperty, value);
            }
        }

        /// <summary>
        /// Shared callback for IsDirty and DisplayDirtyFlag, so toggling either one re-evaluates
        /// the Dirty visual state.
        /// </summary>
        private static void OnIsDirtyField(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            var smartPart = ((Spinner)sender);
            smartPart.SetFieldAsDirty();
        }

        private void SetFieldAsDirty()
        {            
            // "Dirty" shows only when both flags are true. With DisplayDirtyFlag false, IsDirty is
            // still tracked but not displayed.
            if ((!DisplayDirtyFlag) || (!this.IsDirty))
            {
                VisualStateManager.GoToState(this, "NotDirty", false);
            }
            else
            {
                VisualStateManager.GoToState(this, "Dirty", false);
            }
        }
        
        /// <summary>
        /// Values set from code before any user action leave IsDirty false; IsDirty is never
        /// cleared here.
        /// </summary>
        protected override void OnValueChanged(RoutedPropertyChangedEventArgs<double> e)
        {
            if (this.isUserAction)
            {
                this.IsDirty = true;
            }

            base.OnValueChanged(e);
        }

        public bool IsRequired
        {
            get
            {
                return (bool)GetValue(IsRequiredProperty);
            }
            set
            {
                SetValue(IsRequiredProperty, value);
            }
        }

        private static void OnIsRequiredChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            var smartPart = ((Spinner)sender);
            smartPart.UpdateIsRequired();
        }

        /// <summary>
        /// State table: IsRequired false gives Optional; required and either disabled or read-only
        /// gives DisabledRequired; otherwise Required.
        /// </summary>
        private void UpdateIsRequired()
        {
            if (!IsRequired)
            {
                VisualStateManager.GoToState(this, "Optional", false);
            }
            else
            {
                if (!IsEnabled || IsReadOnly)
                {
                    VisualStateManager.GoToState(this, "DisabledRequired", false);
                }
                else
                {
                    VisualStateManager.GoToState(this, "Required", false);
                }
            }
        }

        public bool IsHighlighted
        {
            get
            {
                return (bool)GetValue(IsHighlightedProperty);
            }
            set
            {
                SetValue(IsHighlightedProperty, value);
            }
        }

        private static void OnIsHighlightedChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            var spinner = (Spinner)sender;
            spinner.UpdateIsHighlighted();
        }

        public SolidColorBrush HighlightColor
        {
            get
            {
                return (SolidColorBrush)GetValue(HighlightColorProperty);
            }
            set
            {
                SetValue(HighlightColorProperty, value);
            }
        }

        private static void OnHighlightColorChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            var spinner = (Spinner)sender;
            spinner.UpdateHighlightColor();
        }

        /// <summary>
        /// Returns the brush without applying it, so changing HighlightColor while highlighted does
        /// not recolour the text until IsHighlighted changes.
        /// </summary>
        private SolidColorBrush UpdateHighlightColor()
        {
            return HighlightColor;
        }

        private void UpdateIsHighlighted()
        {
            // The foreground is looked up each time rather than read from the cached textBox, so
            // calls made before the template is applied are silently skipped.
            if (IsHighlighted)
            {
                var valueText = (System.Windows.Controls.TextBox)GetTemplateChild("Text");
                if (valueText != null)
                {
                    valueText.Foreground = UpdateHighlightColor();
                }
            }
            else
            {
                var valueText = (System.Windows.Controls.TextBox)GetTemplateChild("Text");
                if (valueText != null)
                {
                    // Turning the highlight off always restores black, not any style-defined
                    // foreground.
                    valueText.Foreground = new SolidColorBrush(Colors.Black);
                }
            }
        }

        public string Watermark
        {
            get
            {
                return GetValue(WatermarkProperty) as string;
            }
            set
            {
                SetValue(WatermarkProperty, value);
            }
        }
        public bool IsReadOnly
        {
            get
            {
                return (bool)GetValue(IsReadOnlyProperty);
            }
            set
            {
                SetValue(IsReadOnlyProperty, value);
            }
        }

        private static void IsReadOnlyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            Spinner well = (Spinner)d;

            // Read-only changes the required state too, so it is refreshed before the read-only
            // visual state is applied.
            well.UpdateIsRequired();                        

            if (well.IsReadOnly)
            {
                VisualStateManager.GoToState(well, "ReadOnly", false);
            }
            else
            {
                VisualStateManager.GoToState(well, "Normal", false);
            }
        }
    }
}
