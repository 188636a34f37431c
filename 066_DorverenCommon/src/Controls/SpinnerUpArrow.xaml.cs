/*
 * Loads this Path's shape from its paired XAML through InitializeComponent.
 */
namespace Dorveren.Common.Controls
{
    using System.Windows.Shapes;

    public partial class SpinnerUpArrow : Path
    {
        public SpinnerUpArrow()
        {
            this.InitializeComponent();
        }
    }
}
