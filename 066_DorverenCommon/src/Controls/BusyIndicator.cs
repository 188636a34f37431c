/*
 * Toolkit BusyIndicator whose DefaultStyleKey points at this subclass, so the default style keyed
 * to this type applies.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Media.Animation;

namespace Dorveren.Common.Controls
{
    public class BusyIndicator : System.Windows.Controls.BusyIndicator
    {
        public BusyIndicator()
        {
            this.DefaultStyleKey = typeof(BusyIndicator);
        }
      
      
    }
}
