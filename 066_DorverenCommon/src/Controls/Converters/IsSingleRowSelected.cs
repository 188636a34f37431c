/*
 * Turns a selected-row count into a bool that is true only when exactly one row is selected, so
 * counts of 0 and 2 both give false.
 */
using System;
using System.Windows.Data;

namespace Dorveren.Common.Controls.Converters
{
    public class IsSingleRowSelected : IValueConverter
    {
        #region IValueConverter Members

        public object Convert(object value, Type targetType, object parameter,
            System.Globalization.CultureInfo culture)
        {
            // Unboxing cast, so the value must be a boxed int.
            int number = (int)value;
            if (number == 1)
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        public object ConvertBack(object value, Type targetType, object parameter,
            System.Globalization.CultureInfo culture)
        {
            throw new NotImplementedException();
        }

        #endregion IValueConverter Members
    }
}
