using System.Windows;
using Microsoft.Practices.Prism.Commands;
using System.Windows.Controls;
namespace Dorveren.Common.Controls.CommandBehavior
{
    /// <summary>
    /// Command behavior for handling the ItemDragCompleted event of a tree view drag drop target.
    /// This allows us to fire the corresponding command (in the ViewModel).
    /// </summary>
    public class ItemDragCompletedBehavior : CommandBehaviorBase<TreeViewDragDropTarget>
    {
        /// <summary>
        /// Register the actual event handler.
        /// </summary>
        /// <param name="targetObject"></param>
        public ItemDragCompletedBehavior(TreeViewDragDropTarget targetObject)
            : base(targetObject)
        {
            // This is the only subscription point, so each behavior adds exactly one handler.
            targetObject.ItemDragCompleted += TargetObject_ItemDragCompleted;
        }

        /// <summary>
        /// This hooks up the ItemDragCompleted event to the Command.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        public void TargetObject_ItemDragCompleted(object sender, ItemDragEventArgs e)
        {
            // The whole ItemDragEventArgs becomes the parameter, not a DataContext, so the command
            // sees the drag's own event data. It is replaced on every completed drag.
            CommandParameter = e;
            // This runs the current Command with those event args.
            ExecuteCommand();
        }
    }
}
