/*
 * Swaps in its own default style and, once the template is applied, sets the background from
 * ColorHelper's current form background.
 */
using System.Windows;
using System.Windows.Controls;
using Dorveren.Common.Controls.Helpers;

namespace Dorveren.Common.Controls
{
    public class TabControl : System.Windows.Controls.TabControl
    {
        public TabControl()
        {
            DefaultStyleKey = typeof(TabControl);
        }
        
        public override void OnApplyTemplate()
        {            
            base.OnApplyTemplate();
            this.UpdateColor();
        }

        /// <summary>
        /// Each call rereads the color, so calling it again picks up a changed form background.
        /// </summary>
        public void UpdateColor()
        {
            this.Background = ColorHelper.GetCurrentFormBackgroundColor();
        }
    }
}
