/*
 * Replaces a grid cell's stored key with a display value by using reflection to find the
 * DropDownList item whose key property equals the cell value, then reading another property of
 * that item.
 */
using System;
using System.Windows.Data;
using System.Linq;
using System.Reflection;

namespace Dorveren.Common.Controls.Converters
{
    /// <summary>
    /// This is to convert a selected value from the itemsSource to get a value for a specified member path
    /// </summary>
    public class GridDropDownValueConverter : IValueConverter
    {
        #region IValueConverter Members   

        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            var dropDownlist = parameter as DropDownList;
            string key = dropDownlist != null ? dropDownlist.SelectedValuePath : null;
            object cellValue = value;
            string memberPath = dropDownlist != null ? dropDownlist.ValueMemberHolder : null;

            // If any of these checks fails, the cell value passes through unchanged; for example,
            // with SelectedValuePath "Id" and ValueMemberHolder "Name", a cell value of 3 becomes
            // the Name of the item whose Id is 3.
            if (dropDownlist != null && cellValue != null && !string.IsNullOrEmpty(key)
                   && !string.IsNullOrEmpty(memberPath) && dropDownlist.ItemsSource != null)
            {
                foreach (object item in dropDownlist.ItemsSource)
                {
                    PropertyInfo propColumns = item.GetType().GetProperty(key);

                    // object.Equals on boxed values needs matching types, so an int key never
                    // matches a long cell value; the loop does not stop at a match, so the last
                    // matching item wins.
                    if (propColumns != null && object.Equals(propColumns.GetValue(item, null), cellValue))
                    {
                        PropertyInfo propDropDownValues = item.GetType().GetProperty(memberPath);
                        value = propDropDownValues.GetValue(item, null);
                    }

                }
            }
            return value;
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            return null;
        }

        #endregion IValueConverter Members
    }
}
