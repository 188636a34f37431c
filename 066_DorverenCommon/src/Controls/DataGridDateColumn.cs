/*
 * Defines a data grid column that shows a bound value as text in a Border and edits it with a
 * DatePicker. GenerateElement builds the display cell and GenerateEditingElement builds the
 * picker. PrepareCellForEdit records the picker's date when editing starts, and that value comes
 * back to CancelCellEdit, which puts it back into the picker if the edit is abandoned. Both
 * elements use the same Binding and the two alignment properties, so the text and the picker line
 * up alike.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;

namespace Dorveren.Common.Controls
{
	public class DataGridDateColumn : DataGridBoundColumn
	{
        /// <summary>
        /// Alignment given to both the display TextBlock and the editing DatePicker; defaults to
        /// Left.
        /// </summary>
        public static readonly DependencyProperty HorizontalContentAlignmentProperty =
        DependencyProperty.Register("HorizontalContentAlignment", typeof(HorizontalAlignment), typeof(DataGridDateColumn), new PropertyMetadata(HorizontalAlignment.Left));
        public HorizontalAlignment HorizontalContentAlignment
        {
            get { return (HorizontalAlignment)GetValue(HorizontalContentAlignmentProperty); }
            set { SetValue(HorizontalContentAlignmentProperty, value); }
        }
        /// <summary>
        /// Vertical counterpart of the alignment above, defaulting to Center and applied to both
        /// elements the same way.
        /// </summary>
        public static readonly DependencyProperty VerticalContentAlignmentProperty =
            DependencyProperty.Register("VerticalContentAlignment", typeof(VerticalAlignment), typeof(DataGridDateColumn), new PropertyMetadata(VerticalAlignment.Center));
        public VerticalAlignment VerticalContentAlignment
        {
            get { return (VerticalAlignment)GetValue(VerticalContentAlignmentProperty); }
            set { SetValue(VerticalContentAlignmentProperty, value); }
        }
        public DataGridDateColumn()
            : base()
        {
            this.IsReadOnlyColor = true;
        }

        /// <summary>
        /// Editing elements that are not a DatePicker are ignored, so nothing is restored for them.
        /// </summary>
        protected override void CancelCellEdit(FrameworkElement editingElement, object uneditedValue)
        {
            DatePicker datePicker = editingElement as DatePicker;
            if(datePicker != null)
            {
                // The unedited value goes through its string form and DateTime.Parse; a null value
                // clears the date and an unparsable value throws here.
                datePicker.SelectedDate = uneditedValue == null ? null : DateTime.Parse(uneditedValue.ToString()) as DateTime?;
            }
        }

        protected override System.Windows.FrameworkElement GenerateEditingElement(DataGridCell cell, object dataItem)
		{
			DatePicker datePicker = new DatePicker();
            datePicker.IsInDataGrid = true;
            // One unit narrower than the column's rendered width, read once when the editor is
            // created, so resizing the column during an edit does not resize the picker.
            datePicker.Width = this.ActualWidth - 1;
            datePicker.HorizontalAlignment = this.HorizontalContentAlignment;
            datePicker.VerticalAlignment = this.VerticalContentAlignment;
            // Fixed height, independent of the row height.
            datePicker.Height = 20;
            // With the grid's validation mode None, the picker binds through the binding returned
            // by ValidationUtil.CloneBinding with all three validation flags cleared, instead of
            // through this.Binding. Otherwise this.Binding is used as is, and with no Binding the
            // picker stays unbound.
            if(this.OwningGrid.ValidationMode == ValidationModes.None)
            {
                Binding b = ValidationUtil.CloneBinding(this.Binding);
                b.ValidatesOnDataErrors = false;
                b.ValidatesOnExceptions = false;
                b.ValidatesOnNotifyDataErrors = false;
                datePicker.SetBinding(DatePicker.SelectedDateProperty, b);
            }
            else if(this.Binding != null)
            {
                datePicker.SetBinding(DatePicker.SelectedDateProperty, this.Binding);                
            }
            return datePicker;
        }

		protected override System.Windows.FrameworkElement GenerateElement(DataGridCell cell, object dataItem)
        {
            // The cell factory supplies a Border whose Child is cast to TextBlock below;
            // IsEmphasized is passed through to it.
            Border dateColumn = CellElementFactory.CreateCellElement(IsEmphasized);
            if (this.Binding != null)
            {
                TextBlock textBlock = (TextBlock)dateColumn.Child;
                // Display binds Text straight to this.Binding, without the validation flag changes
                // made for the editor.
                textBlock.SetBinding(TextBlock.TextProperty, this.Binding);
                textBlock.HorizontalAlignment = HorizontalContentAlignment;
                textBlock.VerticalAlignment = VerticalContentAlignment;
            }
            // The Border fills the cell, while the TextBlock inside follows the column's
            // alignment.
            dateColumn.HorizontalAlignment = HorizontalAlignment.Stretch;
            dateColumn.VerticalAlignment = VerticalAlignment.Stretch;
            return dateColumn;
        }

        protected override object PrepareCellForEdit(FrameworkElement editingElement, RoutedEventArgs editingEventArgs)
		{
            DatePicker datePicker = editingElement as DatePicker;
            if(datePicker != null)
            {
                // This value becomes uneditedValue for CancelCellEdit; when no date is selected
                // null is used, so cancelling an empty cell leaves it empty.
                return datePicker.SelectedDate;
            }
            // Fallback for an editing element that is not a DatePicker: today's date becomes the
            // unedited value, which CancelCellEdit then ignores.
            return DateTime.Today;
		}
	}
}
