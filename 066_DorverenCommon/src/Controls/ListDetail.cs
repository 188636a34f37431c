/*
 * A ModuleContainer subclass whose only change is that it looks up its own default template style.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Media.Animation;
using Dorveren.Common.Controls.Resources;

namespace Dorveren.Common.Controls
{
    public class ListDetail : ModuleContainer
    {
        public ListDetail()
            : base()
        {
            this.DefaultStyleKey = typeof(ListDetail);
        }
    }
}
