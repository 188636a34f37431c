/*
 * GridSplitter whose only change is its own default style key, so its look comes from the Splitter
 * style.
 */
using System.Windows;
using System.Windows.Controls;

namespace Dorveren.Common.Controls
{
    public class Splitter : GridSplitter
    {
        public Splitter()
        {
            DefaultStyleKey = typeof(Splitter);
        }

        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();
        }
    }
}
