using System.Windows.Controls;

namespace Dorveren.Common.Controls
{
    /// <summary>
    /// Button with the library's standard look; base of IconButton and SplitButton.
    /// </summary>
    public class StandardButton : Button
    {
        public StandardButton()
        {
            DefaultStyleKey = typeof(StandardButton);
        }
    }
}
