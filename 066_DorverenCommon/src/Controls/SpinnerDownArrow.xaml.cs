/*
 * A Path whose markup InitializeComponent loads from the paired XAML file.
 */
namespace Dorveren.Common.Controls
{
    using System.Windows.Shapes;
    
    public partial class SpinnerDownArrow : Path
    {        
        public SpinnerDownArrow()
        {
            InitializeComponent();
        }
    }
}
