/*
 * Turns a Control's MouseLeave event into a command call: the constructor subscribes once, and
 * each leave calls ExecuteCommand with the behavior's current Command and CommandParameter.
 */
using System.Windows.Controls;
using Microsoft.Practices.Prism.Commands;
using System.Windows.Input;

namespace Dorveren.Common.CommandBehavior
{
    public class MouseLeaveBehavior : CommandBehaviorBase<Control>
    {
        public MouseLeaveBehavior(Control control)
            : base(control)
        {
            control.MouseLeave += ControlMouseLeave;
        }

        private void ControlMouseLeave(object sender, MouseEventArgs e)
        {
            ExecuteCommand();
        }
    }
}
