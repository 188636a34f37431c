/*
 * Maps a DataGridFooterVisibility value to a Visibility so an element shows only for the Summary
 * footer, or only for the other footer values when the parameter is the string "Reverse".
 */
using System;
using System.Windows;
using System.Windows.Data;

namespace Dorveren.Common.Controls.Converters
{
    public class FooterVisibilityConverter : IValueConverter
    {
        #region IValueConverter Members

        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            DataGridFooterVisibility footerVisibility = (DataGridFooterVisibility)value;

            // Equals against a string literal, so the match is exact and case-sensitive; any other
            // parameter, null included, takes the normal branch.
            if (parameter != null && parameter.Equals("Reverse"))
            {
                if (footerVisibility == DataGridFooterVisibility.Summary)
                    return Visibility.Collapsed;
                else
                    return Visibility.Visible;
            }
            else
            {
                if (footerVisibility == DataGridFooterVisibility.Summary)
                    return Visibility.Visible;
                else
                    return Visibility.Collapsed;
            }
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            return value;
        }

        #endregion IValueConverter Members
    }
}
