using System.Windows;
using Microsoft.Practices.Prism.Commands;

namespace Dorveren.Common.Controls.CommandBehavior
{
    /// <summary>
    /// Command behavior for handling the ItemExpanded event of the tree view.
    /// This allows us to fire the corresponding command (in the ViewModel).
    /// </summary>
    public class ItemExpandedBehavior : CommandBehaviorBase<TreeView>
    {
        /// <summary>
        /// Register the actual event handler.
        /// </summary>
        /// <param name="targetObject"></param>
        public ItemExpandedBehavior(TreeView targetObject)
            : base(targetObject)
        {
            // This is the only subscription point, so each behavior adds exactly one handler.
            targetObject.ItemExpanded += TargetObject_ItemExpanded;
        }

        /// <summary>
        /// This hooks up the TreeView's ItemExpanded event to the Command.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        public void TargetObject_ItemExpanded(object sender, RoutedEventArgs e)
        {
            // The sender's DataContext becomes the parameter on every expansion. A sender that is
            // not a FrameworkElement makes the cast throw InvalidCastException.
            CommandParameter = ((FrameworkElement)sender).DataContext;
            // This runs the current Command with that DataContext.
            ExecuteCommand();
        }
    }
}
