/*
 * Shows a HyperlinkButton in every cell of a data grid column, in both display and edit modes,
 * built fresh by one factory method from the column's content, command, navigation target,
 * alignment and tooltip settings. Each link is enabled from the column's ActualIsReadOnly at the
 * time it is built, and later IsReadOnly changes reach existing links through RefreshCellContent.
 * The link holds no edited value, so preparing an edit returns an empty string and cancelling does
 * nothing. Unlike the two button columns, clicks are not wired to commit the grid's edit.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using Dorveren.Common.Helpers;

namespace Dorveren.Common.Controls
{
    public class DataGridHyperlinkColumn : DataGridBoundColumn
    {
        public object Content { get; set; }

        public Binding Command { get; set; }
        public Binding CommandParameter { get; set; }

        private HyperlinkButton Button { get; set; }

        /// <summary>
        /// NavigateUri and TargetName are copied to each link as fixed values rather than bindings,
        /// so every row gets the same target.
        /// </summary>
        public Uri NavigateUri { get; set; }
        public string TargetName { get; set; }

        public static readonly DependencyProperty HorizontalContentAlignmentProperty =
             DependencyProperty.Register("HorizontalContentAlignment",
             typeof(HorizontalAlignment), typeof(DataGridHyperlinkColumn),
             new PropertyMetadata(HorizontalAlignment.Left));

        public static readonly DependencyProperty VerticalContentAlignmentProperty =
             DependencyProperty.Register("VerticalContentAlignment",
             typeof(VerticalAlignment), typeof(DataGridHyperlinkColumn),
             new PropertyMetadata(VerticalAlignment.Center));

        public HorizontalAlignment HorizontalContentAlignment
        {
            get { return (HorizontalAlignment)GetValue(HorizontalContentAlignmentProperty); }
            set { SetValue(HorizontalContentAlignmentProperty, value); }
        }

        public VerticalAlignment VerticalContentAlignment
        {
            get { return (VerticalAlignment)GetValue(VerticalContentAlignmentProperty); }
            set { SetValue(VerticalContentAlignmentProperty, value); }
        }

        protected override void CancelCellEdit(FrameworkElement editingElement, object uneditedValue)
        {
        }

        /// <summary>
        /// Edit mode gets a new link set up the same way as the display link.
        /// </summary>
        protected override FrameworkElement GenerateEditingElement(DataGridCell cell, object dataItem)
        {
            return GetHyperLink();
        }

        protected override FrameworkElement GenerateElement(DataGridCell cell, object dataItem)
        {
            return GetHyperLink();
        }

        private HyperlinkButton GetHyperLink()
        {
            var hyperLink = new HyperlinkButton();

            hyperLink.HorizontalAlignment = HorizontalContentAlignment;
            hyperLink.VerticalAlignment = VerticalContentAlignment;
            // Two units of margin on the left and right keep the link text off the cell borders.
            hyperLink.Margin = new Thickness(2, 0, 2, 0);

            if (Content != null)
            {
                // A Binding gives each row's link its own bound text, while any other object
                // becomes the same content on every link.
                if (Content.GetType().Name == "Binding")
                {
                    hyperLink.SetBinding(ContentControl.ContentProperty, Content as Binding);
                }
                else
                {
                    hyperLink.Content = Content;
                }
            }

            if (Command != null)
            {
                hyperLink.SetBinding(HyperlinkButton.CommandProperty, Command);
            }
            if (CommandParameter != null)
            {
                hyperLink.SetBinding(HyperlinkButton.CommandParameterProperty, CommandParameter);
            }
            hyperLink.NavigateUri = NavigateUri;
            hyperLink.TargetName = TargetName;

            // The width is the measured width of the content's ToString text in the link's own
            // font family and size. With no content, the width is left unset.
            if (hyperLink.Content != null)
            {
                hyperLink.Width = CommonUtils.GetTextSize(hyperLink.Content.ToString(), hyperLink.FontFamily, hyperLink.FontSize).Width;
            }

            // Cell will handle read-only.
            hyperLink.IsEnabled = !ActualIsReadOnly;

            // Press mode raises the click when the mouse goes down, not on release.
            hyperLink.ClickMode = ClickMode.Press;

            if (this.ToolTip != null)
            {
                ToolTipService.SetToolTip(hyperLink, this.ToolTip);
            }


            return hyperLink;
        }
        protected override object PrepareCellForEdit(FrameworkElement editingElement, RoutedEventArgs editingEventArgs)
        {
            return string.Empty;
        }

        /// <summary>
        /// Only IsReadOnly changes are applied, and the cast relies on this column's cells holding
        /// links from GetHyperLink.
        /// </summary>
        protected internal override void RefreshCellContent(FrameworkElement element, string propertyName)
        {
            if (propertyName == "IsReadOnly")
            {
                var hyperLink = (HyperlinkButton)element;
                hyperLink.IsEnabled = !IsReadOnly;
            }
        }
    }
}
