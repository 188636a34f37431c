using System.Windows;
using System.Windows.Input;
using System.Windows.Controls;

namespace Dorveren.Common.Controls.CommandBehavior
{
    /// <summary>
    /// Attached Command for a TreeViewDragDropTarget's ItemDragCompleted event. No CommandParameter
    /// property exists here, because the behavior supplies the event args.
    /// </summary>
    public static class ItemDragCompleted
    {
        // a dependency-optimized property that takes a behavior type
        public static readonly DependencyProperty ItemDragCompletedCommandBehaviorProperty =
            DependencyProperty.RegisterAttached("ItemDragCompletedCommandBehavior",
                typeof(ItemDragCompletedBehavior),
                typeof(ItemDragCompleted), null);

        // getter (by convention must be Get[name of the property]
        public static ItemDragCompletedBehavior GetItemDragCompletedCommandBehaviorPropertyCommandBehavior(DependencyObject dependencyObject)
        {
            return (ItemDragCompletedBehavior)dependencyObject.GetValue(ItemDragCompletedCommandBehaviorProperty);
        }

        // setter (by convention must be Set[name of the property]
        public static void SetItemDragCompletedCommandBehaviorPropertyCommandBehavior(DependencyObject dependencyObject, ItemDragCompletedBehavior behavior)
        {
            dependencyObject.SetValue(ItemDragCompletedCommandBehaviorProperty, behavior);
        }

        // a dependency-optimized <b>command</b> property, which enables to set a command for ItemDragCompleted to trigger
        public static readonly DependencyProperty CommandProperty =
            DependencyProperty.RegisterAttached("Command",
                typeof(ICommand),
                typeof(ItemDragCompleted),
                new PropertyMetadata(OnSetCommandCallback));

        // OnSetCommandCallback is invoked when the value of the Command property changes
        // This is done for each behbaior property to enforce hook up to its behavior class

        // getter (by convention must be Get[name of the property]
        public static ICommand GetCommand(DependencyObject dependencyObject)
        {
            return (ICommand)dependencyObject.GetValue(CommandProperty);
        }

        // setter (by convention must be Set[name of the property]
        public static void SetCommand(DependencyObject dependencyObject, ICommand command)
        {
            dependencyObject.SetValue(CommandProperty, command);
        }

        // register the actual event handler that invokes the assigned command for the property
        // if the target object is a TreeViewDragDropTarget, it creates a command behavior and
        // attached it to the property commandBehavior property, and/or sets the targetObject
        private static void OnSetCommandCallback(DependencyObject dependencyObject, DependencyPropertyChangedEventArgs e)
        {
            // Only a TreeViewDragDropTarget is hooked. On any other element the value is stored
            // without effect.
            var targetObject = dependencyObject as TreeViewDragDropTarget;
            if (targetObject != null)
            {
                // This reuses the stored behavior, so reassigning Command swaps the command and
                // keeps a single ItemDragCompleted subscription.
                var behavior = GetOrCreateBehavior(targetObject);
                // A null value, or one that is not an ICommand, becomes a null command, while the
                // behavior stays subscribed.
                behavior.Command = e.NewValue as ICommand;
            }
        }

        // helper to get or create a command behavior
        private static ItemDragCompletedBehavior GetOrCreateBehavior(TreeViewDragDropTarget targetObject)
        {
            // The behavior is kept on the drop target itself, one per target.
            var behavior = targetObject.GetValue(ItemDragCompletedCommandBehaviorProperty) as ItemDragCompletedBehavior;

            if (behavior == null)
            {
                // The constructor subscribes to ItemDragCompleted, so this branch must run at most
                // once per target.
                behavior = new ItemDragCompletedBehavior(targetObject);
                targetObject.SetValue(ItemDragCompletedCommandBehaviorProperty, behavior);
            }

            return behavior;
        }
    }
}
