/*
 * A one-way binding converter that turns a DateTime into display text. DateTime.MaxValue shows the
 * "never" string. DateTime.MinValue shows "never" when any converter parameter is given, and the
 * "indeterminate" string otherwise. Any other date is formatted with ToString.
 */
using System;
using System.Windows.Data;
using System.Globalization;
using Torvodex.onVision.ScheduledTasks.Resources;

namespace Torvodex.onVision.ScheduledTasks.Converters
{
    public class DateTimeToStringConverter : IValueConverter
    {
        #region IValueConverter Members

        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // A null value throws NullReferenceException here, and a value of any other type
            // throws NotSupportedException.
            if (value.GetType() != typeof(DateTime))
            {
                throw new NotSupportedException();
            }
            DateTime date = (DateTime)value;
            if (date == DateTime.MaxValue)
            {
                return ScheduledTasksEditorStrings.DATETIME_NEVER;
            }
            if (date == DateTime.MinValue)
            {
                // Only the presence of a parameter matters here, not its value.
                if (parameter != null)
                {
                    return ScheduledTasksEditorStrings.DATETIME_NEVER;
                }
                else
                {
                    return ScheduledTasksEditorStrings.DATETIME_INDETERMINATE;
                }
            }
            try
            {
                // Uses the current thread culture, not the culture argument.
                return date.ToString();
            }
            catch
            {
            }
            // Reached only when formatting throws, because the empty catch swallows the exception.
            return ScheduledTasksEditorStrings.DATETIME_INDETERMINATE;
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // Always throws, so bindings using this converter must be one-way.
            throw new NotSupportedException();
        }

        #endregion
    }
}
