/*
 * Shows an ImageButton in every cell of a data grid column, in both display and edit modes, built
 * fresh by one factory method from the column's content, command, alignment, tooltip and per-state
 * image settings. A click is raised on press and commits the pending edit of the DataGrid that
 * hosts the button. Each button is enabled from the column's ActualIsReadOnly at the time it is
 * built, and later IsReadOnly changes reach it through RefreshCellContent. No value is edited, so
 * preparing an edit yields an empty string and cancelling restores nothing.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Media;
using Dorveren.Common.Helpers;

namespace Dorveren.Common.Controls
{
    public class DataGridImageButtonColumn : DataGridBoundColumn
    {
        #region Properties

        /// <summary>
        /// Either a Binding, attached to each button so every row shows its own value, or a plain
        /// object set as the content of each button.
        /// </summary>
        public object Content { get; set; }

        public Binding Command { get; set; }

        private ImageButton ImageButton { get; set; }

        public Binding CommandParameter { get; set; }

        public ImageSource ImageSourceNormal { get; set; }

        public ImageSource ImageSourceMouseOver { get; set; }

        public ImageSource ImageSourcePressed { get; set; }

        public ImageSource ImageSourceDisabled { get; set; }

        public ImageSource ImageSourceFocused { get; set; }

        public ImageSource ImageSourceUnfocused { get; set; }

        public static readonly DependencyProperty HorizontalContentAlignmentProperty =
             DependencyProperty.Register("HorizontalContentAlignment",
             typeof(HorizontalAlignment), typeof(DataGridImageButtonColumn),
             new PropertyMetadata(HorizontalAlignment.Center));

        public static readonly DependencyProperty VerticalContentAlignmentProperty =
             DependencyProperty.Register("VerticalContentAlignment",
             typeof(VerticalAlignment), typeof(DataGridImageButtonColumn),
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
        /// Edit mode gets a new button set up the same way as the display button, so the cell shows
        /// the same control while editing.
        /// </summary>
        protected override FrameworkElement GenerateEditingElement(DataGridCell cell, object dataItem)
        {
            return GetImageButton();
        }

        protected override FrameworkElement GenerateElement(DataGridCell cell, object dataItem)
        {
            return GetImageButton();
        }

        private ImageButton GetImageButton()
        {
            var imageButton = new ImageButton();
            if (Content != null)
            {
                // The choice is made by runtime type name: a Binding is bound to the content
                // property, and any other object is assigned directly.
                if (Content.GetType().Name == "Binding")
                {
                    imageButton.SetBinding(ContentControl.ContentProperty, Content as Binding);
                }
                else
                {
                    imageButton.Content = Content;
                }
            }

            imageButton.HorizontalAlignment = HorizontalContentAlignment;
            imageButton.VerticalAlignment = VerticalContentAlignment;

            // Command and CommandParameter are bindings, so each row's button resolves them
            // against its own data item.
            if (Command != null)
            {
                imageButton.SetBinding(ImageButton.CommandProperty, Command);
            }

            if (CommandParameter != null)
            {
                imageButton.SetBinding(ImageButton.CommandParameterProperty, CommandParameter);
            }

            // Cell will handle read-only.
            imageButton.IsEnabled = !ActualIsReadOnly;

            // Each of the six image sources is copied only when it is set, so an unset state
            // leaves that ImageButton property untouched.
            if (ImageSourceNormal != null)
            {
                imageButton.ImageSourceNormal = ImageSourceNormal;
            }

            if (ImageSourceMouseOver != null)
            {
                imageButton.ImageSourceMouseOver = ImageSourceMouseOver;
            }

            if (ImageSourcePressed != null)
            {
                imageButton.ImageSourcePressed = ImageSourcePressed;
            }

            if (ImageSourceDisabled != null)
            {
                imageButton.ImageSourceDisabled = ImageSourceDisabled;
            }
            
            if (ImageSourceFocused != null)
            {
                imageButton.ImageSourceFocused = ImageSourceFocused;
            }

            if (ImageSourceUnfocused != null)
            {
                imageButton.ImageSourceUnfocused = ImageSourceUnfocused;
            }

            // The column's tooltip object is attached to each generated button.
            if (this.ToolTip != null)
            {
                ToolTipService.SetToolTip(imageButton, this.ToolTip);
            }

            // Press mode raises Click when the mouse goes down, so CorrectCellEdit commits the
            // edit before the mouse is released.
            imageButton.ClickMode = ClickMode.Press;

            // Each new button gets its own handler, which ends the grid's pending edit on every
            // click.
            imageButton.Click += new RoutedEventHandler(CorrectCellEdit);
            imageButton.Margin = new Thickness(0);
            return imageButton;
        }

        /// <summary>
        /// Finds the nearest DataGrid ancestor of the clicked button and commits its current edit.
        /// </summary>
        private void CorrectCellEdit(object sender, RoutedEventArgs e)
        {
            Button button = sender as Button;
            var grid = CommonUtils.FindUpVisualTree<DataGrid>(button);
            grid.CommitEdit();
        }

        protected override object PrepareCellForEdit(FrameworkElement editingElement, RoutedEventArgs editingEventArgs)
        {
            return string.Empty;
        }

        /// <summary>
        /// Only IsReadOnly is handled, and the cast assumes the element came from GetImageButton.
        /// </summary>
        protected internal override void RefreshCellContent(FrameworkElement element, string propertyName)
        {
            if (propertyName == "IsReadOnly")
            {
                var imageButton = (ImageButton)element;
                imageButton.IsEnabled = !IsReadOnly;
            }
        }

        #endregion
    }
}
