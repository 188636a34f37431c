using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;

using Dorveren.Common.Controls.Converters;

namespace Dorveren.Common.Controls
{
    /// <summary>
    /// A grid column that uses a drop-down list (AutoCompleteBox) for system codes.
    /// </summary>
    public class DataGridDropDownColumn : DataGridBoundColumn
    {
        /// <summary>
        /// Initializes a new instance of the DataGridDropDownColumn class.
        /// </summary>
        public DataGridDropDownColumn()
        {
            // Editable defaults to true, so drop-downs accept edits unless it is turned off.
            IsReadOnlyColor = true;
            Editable = true;
        }

        #region Properties
        /// <summary>
        /// Gets or sets the ItemsSource binding for the AutoCompleteBox's drop-down list.
        /// </summary>
        public Binding ItemsSource { get; set; }

        /// <summary>
        /// Gets or sets the binding to be used for the AutoCompleteBox SelectedItem property.
        /// </summary>
        public Binding SelectedItemBinding { get; set; }

        /// <summary>
        /// Gets or sets a string representing the ValueMemberPath DependencyProperty 
        /// and optionaly a ValueMemberBinding.
        /// </summary>
        public string ValueMemberPath { get; set; }

        /// <summary>
        /// Gets or sets whether the AutoCompleteBox should be editable.
        /// (False for inquiry; true for maintenance.)
        /// </summary>
        public bool Editable { get; set; }

        /// <summary>
        /// Gets or sets the string representing the DisplayMemberPath DependencyProperty 
        /// and optionaly a DisplayMemberBinding 
        /// used to format items in the list.
        /// </summary>
        public string DisplayMemberPath { get; set; }

        /// <summary>
        /// Gets or sets the AutoCompleteBox text.  Use if you want to display SelectedValue text someplace
        /// when you have a different set of things in your drop-down list.
        /// </summary>
        public Binding Text { get; set; }

        /// <summary>
        /// Gets or sets the method used to filter items that meet the filter criteria.
        /// </summary>
        public AutoCompleteFilterMode FilterMode { get; set; }

        /// <summary>
        /// Gets or sets the selected item in the drop-down list.
        /// </summary>
        public Object SelectedItem { get; set; }

        /// <summary>
        /// Gets or sets the binding that represents the data context's selected item.
        /// </summary>
        public Binding SelectedValue { get; set; }

        /// <summary>
        /// Gets or sets the path that is used to get the value of the SelectedValue property from the source object.
        /// </summary>
        public string SelectedValuePath { get; set; }

        #endregion
        #region Dependency Properties
        /// <summary>
        /// A dependency property for the horizontal alignment of the text in the cell coming from the drop-down.
        /// </summary>
        public static readonly DependencyProperty HorizontalContentAlignmentProperty =
             DependencyProperty.Register("HorizontalContentAlignment",
             typeof(HorizontalAlignment), typeof(DataGridDropDownColumn),
             new PropertyMetadata(HorizontalAlignment.Left));

        /// <summary>
        /// A dependency property for the vertical alignment of the text in the cell coming from the drop-down.
        /// </summary>
        public static readonly DependencyProperty VerticalContentAlignmentProperty =
             DependencyProperty.Register("VerticalContentAlignment",
             typeof(VerticalAlignment), typeof(DataGridDropDownColumn),
             new PropertyMetadata(VerticalAlignment.Center));

        /// <summary>
        /// Gets or sets the horizontal alignment of the text in the cell coming from the drop-down.
        /// </summary>
        public HorizontalAlignment HorizontalContentAlignment
        {
            get { return (HorizontalAlignment)GetValue(HorizontalContentAlignmentProperty); }
            set { SetValue(HorizontalContentAlignmentProperty, value); }
        }

        /// <summary>
        /// Gets or sets the vertical alignment of the text in the cell coming from the drop-down.
        /// </summary>
        public VerticalAlignment VerticalContentAlignment
        {
            get { return (VerticalAlignment)GetValue(VerticalContentAlignmentProperty); }
            set { SetValue(VerticalContentAlignmentProperty, value); }
        }
        #endregion

        #region Implementation
        /// <summary>
        /// Cancels the edit on a cell.  Sets the cell's value back to the beginning value.
        /// </summary>
        /// <param name="editingElement">The grid's edit element.</param>
        /// <param name="uneditedValue">The value of the cell before edit.</param>
        protected override void CancelCellEdit(FrameworkElement editingElement, object uneditedValue)
        {
            // uneditedValue is the SelectedValue returned by PrepareCellForEdit, written back here as
            // SelectedValue.
            var dropDown = editingElement as DropDownList;
            if (dropDown != null)
            {
                dropDown.SelectedValue = uneditedValue;
            }
        }

        /// <summary>
        /// Generates the drop-down's edit element.
        /// </summary>
        /// <param name="cell">The data grid's cell element.</param>
        /// <param name="dataItem">The data context's item.</param>
        /// <returns>The reference to the editing element.</returns>
        protected override FrameworkElement GenerateEditingElement(DataGridCell cell, object dataItem)
        {
            // The drop-down is built first so that it is fully configured when passed to the
            // converter below.
            var dropDown = GetDropDown(this);
            
            // When a Text binding is given, GetDropDown has already bound Text, so this step is
            // skipped.
            if (SelectedValue != null && Text == null)
            {
                // Without a column Binding, this path-less binding targets the row's data item
                // itself.
                var dropDownBinding = new Binding();
                if (Binding != null)
                {
                    // Only Path and Source are copied. Mode and all other settings keep Binding
                    // defaults.
                    dropDownBinding.Path = Binding.Path;
                    dropDownBinding.Source = Binding.Source;
                
                    var converter = new GridDropDownValueConverter();
                    dropDownBinding.Converter = converter;
                    dropDownBinding.ConverterParameter = dropDown;
                }

                dropDown.SetBinding(AutoCompleteBox.TextProperty, dropDownBinding);
            }
            
            return dropDown;
        }

        /// <summary>
        /// Gets a configured drop-down list object for a system code cell element.
        /// </summary>
        /// <param name="column">The current column to generate an element for.</param>
        /// <returns>An AutoCompleteBox that represents the drop-down list of system code options.</returns>
        private DropDownList GetDropDown(DataGridDropDownColumn column)
        {
            var dropDown = new DropDownList();
            // Width is a one-time copy of the column's current width and does not follow later
            // resizing.
            dropDown.Width = ActualWidth;
            dropDown.Height = 20;
            // Shifts the box one pixel left and one pixel up inside the cell.
            dropDown.Margin = new Thickness(-1, -1, 0, 0);
            
            dropDown.HorizontalAlignment = HorizontalContentAlignment;
            dropDown.VerticalAlignment = VerticalContentAlignment;

            // Without a column Binding, the box gets no selection, paths, filter mode or items.
            if (Binding == null)
                return dropDown;

            if (SelectedItemBinding != null)
            {
                dropDown.SetBinding(DropDownList.SelectedItemBindingProperty, SelectedItemBinding);
            }

            if (Text != null)
            {
                dropDown.SetBinding(AutoCompleteBox.TextProperty, Text);
            }

            if (SelectedItem != null)
            {
                dropDown.SelectedItem = SelectedItem;
            }

            //We need to make sure that we don't mess with the original Binding when we are in the grid.
            //So if we are not validating, I will clone it and tell it not to validate.  Otherwise, I will give it the original binding.
            if (OwningGrid.ValidationMode == ValidationModes.None)
            {
                // OwningGrid is read directly, so the column must already belong to a grid.
                Binding tempBinding = new Binding();

                // In both branches, SelectedValue takes precedence over the column Binding for
                // SelectedValueProperty.
                if (SelectedValue != null)
                {
                    tempBinding = this.SelectedValue;
                }
                else
                {
                    tempBinding = this.Binding;
                }
                
                Binding bindingWithoutValidating = ValidationUtil.CloneBinding(tempBinding);
                bindingWithoutValidating.ValidatesOnDataErrors = false;
                bindingWithoutValidating.ValidatesOnExceptions = false;
                bindingWithoutValidating.ValidatesOnNotifyDataErrors = false;
                dropDown.SetBinding(DropDownList.SelectedValueProperty, bindingWithoutValidating);
            }
            else
            {
                if (SelectedValue != null)
                {
                    dropDown.SetBinding(DropDownList.SelectedValueProperty, SelectedValue);
                }
                else
                {
                    dropDown.SetBinding(DropDownList.SelectedValueProperty, Binding);
                }
            }

            if (ValueMemberPath != null)
            {
                dropDown.ValueMemberHolder = ValueMemberPath;
            }

            dropDown.Editable = Editable;

            if (SelectedValuePath != null)
            {
                dropDown.SelectedValuePath = SelectedValuePath;
            }

            if (DisplayMemberPath != null)
            {
                dropDown.DisplayMemberPath = DisplayMemberPath;
            }

            // FilterMode is copied even when never set. An unset column therefore passes the
            // enum's default value rather than keeping the control's own default.
            dropDown.FilterMode = FilterMode;

            // ItemsSource is bound last, after the paths and selection bindings are in place.
            if (this.ItemsSource != null)
            {
                dropDown.SetBinding(AutoCompleteBox.ItemsSourceProperty, this.ItemsSource);
            }
            
            return dropDown;
        }
        #endregion
        #region Methods
        /// <summary>
        /// Generates the element associated with the drop-down cell.
        /// The program doesn't actually use this main element.  AutoCompleteBox uses
        /// GenerateEditingElement for IsReadOnly = true and IsReadOnly = false states
        /// depending on Editable property.
        /// This element is required for preliminary column validation.
        /// </summary>
        /// <param name="cell">The current cell to generate an element for.</param>
        /// <param name="dataItem">The DataGridRow and its UIElements associated with a cell's data item.</param>
        /// <returns>A Border element that represents the text display for the system code.</returns>
        protected override FrameworkElement GenerateElement(DataGridCell cell, object dataItem)
        {
            // The Child of this element is cast to TextBlock below, so it must be a TextBlock.
            var cellElement = CellElementFactory.CreateCellElement(IsEmphasized);
            
            // A SelectedValue path is displayed first. Otherwise the column Binding is used, and
            // with neither the text block stays unbound.
            if (SelectedValue != null)
            {
                var setValueBinding = new Binding();
                setValueBinding.Path = SelectedValue.Path;
                setValueBinding.Source = SelectedValue.Source;
                var converter = new GridDropDownValueConverter();
                setValueBinding.Converter = converter;
                // Every display cell builds its own full drop-down only to serve as the converter
                // parameter.
                setValueBinding.ConverterParameter = GetDropDown(this);

                var textBlock = (TextBlock)cellElement.Child;
                textBlock.SetBinding(TextBlock.TextProperty, setValueBinding);
                textBlock.HorizontalAlignment = HorizontalContentAlignment;
                textBlock.VerticalAlignment = VerticalContentAlignment;

            }
            else if (Binding != null)
            {
                var setValueBinding = new Binding();
                setValueBinding.Path = Binding.Path;
                setValueBinding.Source = Binding.Source;

                // A column Binding that uses DataGridValueConverter gets the drop-down converter
                // instead. Any other converter is reused with its own parameter.
                if (Binding == null || Binding.Converter.GetType() == typeof(DataGridValueConverter))
                {
                    var converter = new GridDropDownValueConverter();
                    setValueBinding.Converter = converter;
                    setValueBinding.ConverterParameter = GetDropDown(this);
                }
                else
                {
                    setValueBinding.Converter = Binding.Converter;
                    setValueBinding.ConverterParameter = Binding.ConverterParameter;
                }
                
                var textBlock = (TextBlock)cellElement.Child;
                textBlock.SetBinding(TextBlock.TextProperty, setValueBinding);

                textBlock.HorizontalAlignment = HorizontalContentAlignment;
                textBlock.VerticalAlignment = VerticalContentAlignment;
            }
            
            // Have the drop-down control extend the border of the cell.
            cellElement.HorizontalAlignment = HorizontalAlignment.Stretch;
            cellElement.VerticalAlignment = VerticalAlignment.Stretch;

            return cellElement;
        }

        /// <summary>
        /// Sets the text in the edit cell to the text in the editing element.
        /// </summary>
        /// <param name="editingElement">The current element.</param>
        /// <param name="editingEventArgs">The edit event data.</param>
        /// <returns>A string representing the edited text.</returns>
        protected override object PrepareCellForEdit(FrameworkElement editingElement, RoutedEventArgs editingEventArgs)
        {
            // editingElement is the DropDownList built by GenerateEditingElement. Its SelectedValue becomes
            // the uneditedValue given to CancelCellEdit.
            var dropDown = editingElement as DropDownList;
            return dropDown.SelectedValue;
        }
        #endregion
    }
}
