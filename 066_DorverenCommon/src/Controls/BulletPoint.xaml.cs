/*
 * Canvas whose content is defined in its XAML markup, which InitializeComponent loads during
 * construction.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Media.Animation;

namespace Dorveren.Common.Controls
{
    public partial class BulletPoint : Canvas
    {
        public BulletPoint()
        {
            // Required to initialize variables
            InitializeComponent();
        }
    }
}
