/*
 * Builds a "first - last" item range label from a zero-based page index and the page size passed
 * as the parameter.
 */
using System;
using System.Windows;
using System.Windows.Data;
namespace Dorveren.Common.Controls.Converters
{
    public class PageIndexToDisplayRangeConverter : IValueConverter
    {
          #region IValueConverter Members

        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            
            int pageSize = int.Parse(parameter.ToString());
            int pageIndex = int.Parse(value.ToString());

            // Index 0 gives 1, as the formula would too; with page size 10, index 2 gives 21 and
            // the label "21 - 30", and the upper end is not limited by any item count.
            int displayIndex = pageIndex == 0 ? 1 : pageIndex * pageSize + 1;
            
            return displayIndex.ToString() + " - " + (displayIndex - 1 + pageSize).ToString();
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotImplementedException();
        }

        #endregion IValueConverter Members
    }
}
