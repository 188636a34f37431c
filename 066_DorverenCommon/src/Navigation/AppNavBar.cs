using System.Windows.Controls;

namespace Dorveren.Common.Navigation
{
    /// <summary>
    /// Application navigation bar that holds the NavBar buttons (NavItemBase.ParentNavBar).
    /// </summary>
    public class AppNavBar : ItemsControl
    {
        public AppNavBar()
        {
            DefaultStyleKey = typeof(AppNavBar);
        }
    }
}
