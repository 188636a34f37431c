/*
 * Applies a composite format string, passed as the binding parameter, to a value in both binding
 * directions, parsing the value as a number first so numeric format specifiers take effect.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Ink;
using System.Windows.Media.Animation;

namespace Dorveren.Common.Controls.Converters
{
    public class TextFormatConverter : IValueConverter
    {
        #region IValueConverter Members

        public object Convert(object value, Type targetType, object parameter,
            System.Globalization.CultureInfo culture)
        {
            return Format(value, parameter);
        }

        public object ConvertBack(object value, Type targetType, object parameter,
            System.Globalization.CultureInfo culture)
        {
            return Format(value, parameter);
        }

        #endregion IValueConverter Members

        public object Format(object value, object param)
        {
            if (value == null)
            {
                return value;
            }

            int number;
            // Order matters: "1234" parses as an int and "12.5" only as a double, so with the
            // parameter "{0:N2}" they become "1,234.00" and "12.50" under an English culture,
            // while non-numeric values are formatted as they are.
            if (int.TryParse(value.ToString(), out number))
            {
                return string.Format(param.ToString(), number);
            }

            double decNum;
            if (double.TryParse(value.ToString(), out decNum))
            {
                return string.Format(param.ToString(), decNum);
            }

            return string.Format(param.ToString(), value);
        }
    }
}
