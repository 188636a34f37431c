/*
 * Defines a data grid column that shows a bound value in a TextBlock inside a Border and edits it
 * in a TextBox. GenerateElement builds the display cell through GetTextColumn, and
 * GenerateEditingElement builds the editor. PrepareCellForEdit records the editor's text when
 * editing starts, and CancelCellEdit writes that text back if the edit is abandoned. Both elements
 * share the column's Binding and the two alignment properties. The column also exposes a
 * FilterColumn string, which nothing in this class reads.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;

namespace Dorveren.Common.Controls {
    public class DataGridTextColumn:DataGridBoundColumn {

        public static readonly DependencyProperty HorizontalContentAlignmentProperty =
        DependencyProperty.Register("HorizontalContentAlignment", typeof(HorizontalAlignment), typeof(DataGridTextColumn), new PropertyMetadata(HorizontalAlignment.Left));
        public HorizontalAlignment HorizontalContentAlignment {
            get { return (HorizontalAlignment)GetValue(HorizontalContentAlignmentProperty); }
            set { SetValue(HorizontalContentAlignmentProperty, value); }
        }
        public static readonly DependencyProperty VerticalContentAlignmentProperty =
            DependencyProperty.Register("VerticalContentAlignment", typeof(VerticalAlignment), typeof(DataGridTextColumn), new PropertyMetadata(VerticalAlignment.Center));
        public VerticalAlignment VerticalContentAlignment {
            get { return (VerticalAlignment)GetValue(VerticalContentAlignmentProperty); }
            set { SetValue(VerticalContentAlignmentProperty, value); }
        }

        /// <summary>
        /// Registered as an attached property but read and written here through an instance
        /// wrapper; the default is the empty string.
        /// </summary>
        public static readonly DependencyProperty FilterColumnProperty = DependencyProperty.RegisterAttached("FilterColumn", typeof(string), typeof(DataGridTextColumn), new PropertyMetadata(string.Empty, null));

        public string FilterColumn {
            get { return (string)GetValue(FilterColumnProperty); }
            set { SetValue(FilterColumnProperty, value); }
        }
        public DataGridTextColumn() {
            this.IsReadOnlyColor = true;
        }

        /// <summary>
        /// A null unedited value leaves whatever was typed in place instead of clearing the box.
        /// </summary>
        protected override void CancelCellEdit(FrameworkElement editingElement, object uneditedValue) {
            TextBox textBox = editingElement as TextBox;
            if(textBox != null && uneditedValue != null) {
                textBox.Text = uneditedValue.ToString();
            }
        }

        protected override FrameworkElement GenerateEditingElement(DataGridCell cell, object dataItem) {
            TextBox textBox = new TextBox();
            // Matches the column's rendered width at the moment editing starts.
            textBox.Width = this.ActualWidth;
            textBox.HorizontalAlignment = this.HorizontalContentAlignment;
            textBox.VerticalAlignment = this.VerticalContentAlignment;

            // Without a binding the editor is returned early and unbound, skipping the fixed
            // height and SelectAll below.
            if(this.Binding == null)
                return textBox;

            // As in the date column, validation mode None uses the binding from
            // ValidationUtil.CloneBinding with its validation flags cleared; any other mode binds
            // this.Binding directly.
            if(this.OwningGrid.ValidationMode == ValidationModes.None) {
                Binding b = ValidationUtil.CloneBinding(this.Binding);
                b.ValidatesOnDataErrors = false;
                b.ValidatesOnExceptions = false;
                b.ValidatesOnNotifyDataErrors = false;
                textBox.SetBinding(TextBox.TextProperty, b);
            } else {
                textBox.SetBinding(TextBox.TextProperty, this.Binding);
            }
            textBox.Height = 22;
            // Runs after the binding is set, so typing replaces the whole starting text.
            textBox.SelectAll();
            return textBox;
        }

        protected override FrameworkElement GenerateElement(DataGridCell cell, object dataItem) {
            Border textCell = this.GetTextColumn();
            textCell.HorizontalAlignment = HorizontalAlignment.Stretch;
            textCell.VerticalAlignment = VerticalAlignment.Stretch;
            return textCell;
        }

        private Border GetTextColumn() {
            Border dateColumn = CellElementFactory.CreateCellElement(IsEmphasized);
            // With no Binding the Border is returned with its inner element untouched and unbound.
            if(this.Binding != null) {
                TextBlock textBlock = (TextBlock)dateColumn.Child;
                textBlock.SetBinding(TextBlock.TextProperty, this.Binding);
                textBlock.HorizontalAlignment = HorizontalContentAlignment;
                textBlock.VerticalAlignment = VerticalContentAlignment;
            }
            return dateColumn;
        }

        protected override object PrepareCellForEdit(FrameworkElement editingElement, RoutedEventArgs editingEventArgs) {
            TextBox textBox = editingElement as TextBox;
            // The current text becomes uneditedValue for CancelCellEdit; for example, "abc" is
            // written back into the box if the edit is cancelled.
            return textBox.Text;
        }
    }
}
