using System.Windows;
using Microsoft.Practices.Prism.Commands;

namespace Dorveren.Common.Controls.CommandBehavior
{
    /// <summary>
    /// Command behavior for handling the left mouse click.
    /// This allows us to fire the corresponding command (in the ViewModel).
    /// </summary>
    public class MouseLeftButtonDOWNBehavior : CommandBehaviorBase<TreeView>
    {
        /// <summary>
        /// Register the actual event handler.
        /// </summary>
        /// <param name="targetObject"></param>
        public MouseLeftButtonDOWNBehavior(TreeView targetObject)
            : base(targetObject)
        {
            // This is the only place the handler is subscribed, so each behavior instance adds
            // exactly one handler to the tree.
            targetObject.MouseLeftButtonDOWN += TargetObject_MouseLeftButtonDOWN;
        }

        /// <summary>
        /// This hooks up the TreeView's MouseLeftButtonDOWN event to the Command.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        public void TargetObject_MouseLeftButtonDOWN(object sender, RoutedEventArgs e)
        {
            // The sender's DataContext replaces any earlier parameter on every press. A sender
            // that is not a FrameworkElement makes the cast throw InvalidCastException.
            CommandParameter = ((FrameworkElement)sender).DataContext;
            // This runs the current Command with that DataContext as its parameter.
            ExecuteCommand();
        }
    }
}
