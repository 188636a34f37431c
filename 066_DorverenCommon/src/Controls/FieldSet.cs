/*
 * Expander that can be locked open. When IsCollapsible is false, OnApplyTemplate hides the
 * ExpanderButton template part and expands the control, and the Collapsed handler expands it again
 * whenever it collapses.
 */
using System;
using System.Windows;
using System.Windows.Controls;

namespace Dorveren.Common.Controls
{
    [TemplatePart(Name = ExpanderButton, Type = typeof(ExpanderButton))]
    public class FieldSet : Expander
    {
        public static readonly DependencyProperty IsCollapsibleProperty =
         DependencyProperty.Register("IsCollapsible",
         typeof(bool), typeof(FieldSet), new PropertyMetadata(true));

        /// <summary>
        /// Template part name used by the TemplatePart attribute above, so the button in the
        /// template must carry this name for the hiding to work.
        /// </summary>
        private const string ExpanderButton = "ExpanderButton";

        private ExpanderButton expanderButton;

        public FieldSet()
        {
            DefaultStyleKey = typeof(FieldSet);
            this.Collapsed += FieldSet_Collapsed;
        }

        /// <summary>
        /// The collapse is undone rather than cancelled: Collapsed has already fired when this sets
        /// IsExpanded back to true.
        /// </summary>
        void FieldSet_Collapsed(object sender, RoutedEventArgs e)
        {
            if (!IsCollapsible)
                IsExpanded = true;
        }

        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();

            expanderButton = this.GetTemplateChild(ExpanderButton) as ExpanderButton;

            if (expanderButton != null)
            {
                if (IsCollapsible)
                    expanderButton.ExpanderButtonVisibility = Visibility.Visible;
                else
                {
                    expanderButton.ExpanderButtonVisibility = Visibility.Collapsed;
                    IsExpanded = true;
                }

            }
        }

        public bool IsCollapsible
        {
            get { return (bool)GetValue(IsCollapsibleProperty); }
            set { SetValue(IsCollapsibleProperty, value); }
        }
    }
}
