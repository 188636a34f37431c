/*
 * Shows a StandardButton in every cell of a data grid column, in both display and edit modes,
 * built by one factory method from the column's content, command, alignment and tooltip settings.
 * A click is raised on press and commits the pending edit of the DataGrid that hosts the button.
 * The column's read-only state is read once, before the column marks itself read-only, and that
 * cached value sets the enabled state of every later button. Later changes to IsReadOnly reach
 * existing buttons through RefreshCellContent. Cancelling and preparing an edit do nothing useful,
 * since the button holds no edited value.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Data;
using Dorveren.Common.Helpers;

namespace Dorveren.Common.Controls
{
    public class DataGridButtonColumn : DataGridBoundColumn
    {
        /// <summary>
        /// Either a Binding, which is attached to each button so every row shows its own value, or
        /// a plain object set as the content of each button.
        /// </summary>
        public object Content { get; set; }

        public Binding Command { get; set; }
        /// <summary>
        /// Holds only the most recently generated button, because each call to GetButton overwrites
        /// it.
        /// </summary>
        private StandardButton Button { get; set; }
        /// <summary>
        /// Null until the first button is built, then keeps the column's read-only state as it was
        /// before GetButton set IsReadOnly to true.
        /// </summary>
        private bool? buttonsReadOnly;
        public Binding CommandParameter { get; set; }

        public static readonly DependencyProperty HorizontalContentAlignmentProperty =
             DependencyProperty.Register("HorizontalContentAlignment",
             typeof(HorizontalAlignment), typeof(DataGridButtonColumn),
             new PropertyMetadata(HorizontalAlignment.Center));

        public static readonly DependencyProperty VerticalContentAlignmentProperty =
             DependencyProperty.Register("VerticalContentAlignment",
             typeof(VerticalAlignment), typeof(DataGridButtonColumn),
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

        /// <summary>
        /// There is nothing to restore, because the button edits no value and PrepareCellForEdit
        /// returns an empty string as the unedited value.
        /// </summary>
        protected override void CancelCellEdit(FrameworkElement editingElement, object uneditedValue)
        {
        }

        /// <summary>
        /// Edit mode gets a new button set up the same way as the display button, so the cell looks
        /// the same when it enters editing.
        /// </summary>
        protected override FrameworkElement GenerateEditingElement(DataGridCell cell, object dataItem)
        {
            return GetButton();
        }

        protected override FrameworkElement GenerateElement(DataGridCell cell, object dataItem)
        {
            return GetButton();
        }

        private StandardButton GetButton()
        {
            var button = new StandardButton();
            if (Content != null)
            {
                // The choice is made by runtime type name: a Binding is bound to the content
                // property, and any other object is assigned directly.
                if (Content.GetType().Name == "Binding")
                {
                    button.SetBinding(ContentControl.ContentProperty, Content as Binding);
                }
                else
                {
                    button.Content = Content;
                }
            }

            // If we set the button to be default, then it will act as the button that gets the "Click" event whenever the user hits enter.
            // Since we set the button to NOT be default, it means that we can receive the event when user hits ENTER on the last row.
            // (But it will not receive the event when the user clicks on the button.  I dont know why..)
            button.IsDefault = false;

            button.HorizontalAlignment = HorizontalContentAlignment;
            button.VerticalAlignment = VerticalContentAlignment;

            button.Click += new RoutedEventHandler(CorrectCellEdit);

            if (Command != null)
            {
                button.SetBinding(ButtonBase.CommandProperty, Command);
            }
            if (CommandParameter != null)
            {
                button.SetBinding(ButtonBase.CommandParameterProperty, CommandParameter);
            }

            // Cell will handle read-only.
            if (buttonsReadOnly == null)
            {
                // Only the first call reads ActualIsReadOnly, and later calls reuse the cached
                // value, since the column sets its own IsReadOnly to true further down.
                buttonsReadOnly = ActualIsReadOnly;
            }
            button.IsEnabled = !buttonsReadOnly.Value;

            // Press mode raises Click as soon as the mouse goes down, not on release.
            button.ClickMode = ClickMode.Press;

            IsReadOnly = true;

            Button = button;

            if (this.ToolTip != null)
            {
                ToolTipService.SetToolTip(button, this.ToolTip);
            }

            return button;
        }

        private void CorrectCellEdit(object sender, RoutedEventArgs e)
        {
            Button button = sender as Button;
            // Walks up the visual tree from the clicked button to the grid that hosts it, then
            // commits that grid's current edit.
            var grid = CommonUtils.FindUpVisualTree<DataGrid>(button);
            grid.CommitEdit();
        }
        protected override object PrepareCellForEdit(FrameworkElement editingElement, RoutedEventArgs editingEventArgs)
        {
            return string.Empty;
        }

        /// <summary>
        /// Only a change to IsReadOnly is handled, and the cast relies on every cell element of
        /// this column being a StandardButton from GetButton.
        /// </summary>
        protected internal override void RefreshCellContent(FrameworkElement element, string propertyName)
        {
            if (propertyName == "IsReadOnly")
            {
                var button = (StandardButton)element;
                button.IsEnabled = !IsReadOnly;
            }
        }
    }
}
