/*
 * Value converter that turns a Boolean into a vertical Thickness: 7 above and 7 below for true,
 * and none for false or null. It only converts one way, since ConvertBack throws.
 */
using System;
using System.Globalization;
using System.Windows;
using System.Windows.Data;

namespace Dorveren.Common.Controls.Converters
{
    public class TreeItemsMarginConverter : IValueConverter
    {

        #region IValueConverter Members

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            if (value != null)
            {

                // A non-null value that is not a bool throws InvalidCastException at this cast.
                if ((bool)value)
                {
                    return new Thickness(0, 7, 0, 7);
                }
                else
                {
                    return new Thickness(0);
                }
            }
            else
            {
                return new Thickness(0);
            }

        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotImplementedException();
        }

        #endregion
    }
}
