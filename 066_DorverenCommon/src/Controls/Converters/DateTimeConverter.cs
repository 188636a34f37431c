/*
 * Formats a DateTime for display in a binding and parses edited text back into a DateTime,
 * returning the raw input unchanged when parsing fails.
 */
using System;
using System.Windows.Data;

namespace Dorveren.Common.Controls.Converters
{
        #region Helpers

        public class DateTimeConverter : IValueConverter
        {
            #region IValueConverter Members

            public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
            {
                if (value == null)
                    return null;

                // Unboxing cast, so any non-null value must be a DateTime; a parameter is used as
                // a format string such as "yyyy-MM-dd", otherwise "{0:d}" gives the current
                // culture's short date.
                DateTime theDate = (DateTime)value;
                if (parameter != null)
                    return theDate.ToString(parameter.ToString());
                else
                    return string.Format("{0:d}", theDate);
            }

            public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
            {
                string theDateString = value.ToString();
                DateTime theDate;
                if (DateTime.TryParse(theDateString, out theDate))
                    return theDate;
                else
                    return value;
            }

            #endregion
        }
        #endregion Helpers

}
