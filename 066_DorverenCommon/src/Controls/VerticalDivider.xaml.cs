/*
 * Code-behind for a Grid-based vertical divider whose content is defined in XAML.
 */
using System.Windows.Controls;

namespace Dorveren.Common.Controls
{
    public partial class VerticalDivider : Grid
    {
        public VerticalDivider()
        {
            InitializeComponent();
        }
    }
}
