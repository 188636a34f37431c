/*
 * Hides an element when the bound value is a string and shows it for any other value, null
 * included; ConvertBack hands the value back unchanged.
 */
using System;
using System.Windows;
using System.Windows.Data;

namespace Dorveren.Common.Controls.Converters
{
    public class HeaderTypeVisibility : IValueConverter
    {

        #region IValueConverter Members

        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            if (value is System.String)
            {
                return Visibility.Collapsed;
            }
            else
            {
                return Visibility.Visible;
            }
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            return value;
        }

        #endregion
    }
}
