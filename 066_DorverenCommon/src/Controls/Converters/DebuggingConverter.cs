using System;
using System.Windows.Data;

namespace Dorveren.Common.Controls.Converters
{
    /// <summary>
    /// This class is intended as a basic debugging tool to allow you to break when a coverter is being called "in action"
    /// Most commonly I use this to verify that a converter is getting the values I expect it to
    /// </summary>    
    public class DebuggingConverter : IValueConverter
    {
        #region IValueConverter Members

        /// <summary>
        /// Passes the value through unchanged so a breakpoint here shows what the binding supplies.
        /// </summary>
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            //sets a breakpoint here which lets you inspect your variables
            return value; 
        }

        /// <summary>
        /// Use only in one-way bindings, because ConvertBack throws.
        /// </summary>
        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotImplementedException("This method should never be called");
        }

        #endregion
    }
}
