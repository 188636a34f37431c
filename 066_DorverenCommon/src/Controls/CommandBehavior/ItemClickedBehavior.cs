using System.Windows;
using Microsoft.Practices.Prism.Commands;
using System.Windows.Controls;

namespace Dorveren.Common.Controls.CommandBehavior
{
    /// <summary>
    /// Command behavior for handling the ItemClicked event of the tree view.
    /// This allows us to fire the corresponding command (in the ViewModel).
    /// </summary>
    public class ItemClickedBehavior : CommandBehaviorBase<TreeView>
    {
        /// <summary>
        /// Register the actual event handler.
        /// </summary>
        /// <param name="targetObject"></param>
        public ItemClickedBehavior(TreeView targetObject)
            : base(targetObject)
        {
            // This is the only subscription point, so each behavior adds exactly one ItemClicked
            // handler.
            targetObject.ItemClicked += TargetObject_ItemClicked;
        }

        /// <summary>
        /// This hooks up the TreeView's ItemClicked event to the Command.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        public void TargetObject_ItemClicked(object sender, RoutedEventArgs e)
        {
            // The parameter is the sender itself, not its DataContext. The command therefore
            // receives the raising control, and any earlier parameter is replaced on each click.
            CommandParameter = sender;
            // This runs the current Command with that sender as its parameter.
            ExecuteCommand();
        }
    }
}
