using System.Windows;
using Microsoft.Practices.Prism.Commands;
using System.Windows.Controls;
namespace Dorveren.Common.Controls.CommandBehavior
{
    /// <summary>
    /// Command behavior for handling the ItemDragStarting event of a tree view drag drop target.
    /// This allows us to fire the corresponding command (in the ViewModel).
    /// </summary>
    public class ItemDragStartingBehavior : CommandBehaviorBase<TreeViewDragDropTarget>
    {
        /// <summary>
        /// Register the actual event handler.
        /// </summary>
        /// <param name="targetObject"></param>
        public ItemDragStartingBehavior(TreeViewDragDropTarget targetObject)
            : base(targetObject)
        {
            // This is the only subscription point, so each behavior adds exactly one handler.
            targetObject.ItemDragStarting += TargetObject_ItemDragStarting;
        }

        /// <summary>
        /// This hooks up the ItemDragStarting event to the Command.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        public void TargetObject_ItemDragStarting(object sender, ItemDragEventArgs e)
        {
            // The full ItemDragEventArgs of the starting drag becomes the parameter, replacing any
            // earlier value.
            CommandParameter = e;
            // The command runs synchronously inside the event, before the handler returns.
            ExecuteCommand();
        }
    }
}
