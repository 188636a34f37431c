/*
 * A navigation menu item whose Command is bound to NavButtonClickCommand on its inherited
 * DataContext and which passes itself as the command parameter, so the command can read its
 * ViewName and ModuleName.
 */
using System.Windows.Data;

namespace Dorveren.Common.Navigation
{
    public class NavMenuItem : NavItemBase
    {
        private const string CommandingPropertyPath = "NavButtonClickCommand";
        public NavMenuItem()
            : base()
        {
            this.DefaultStyleKey = typeof(NavMenuItem);
            Binding binding = new Binding();
            binding.Path = new System.Windows.PropertyPath(CommandingPropertyPath);
            this.SetBinding(System.Windows.Controls.Primitives.ButtonBase.CommandProperty, binding);
            this.CommandParameter = this;
        }

        public string ViewName { get; set; }

        public string ModuleName { get; set; }
    }
}
