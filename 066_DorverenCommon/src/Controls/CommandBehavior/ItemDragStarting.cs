using System.Windows;
using System.Windows.Input;
using System.Windows.Controls;

namespace Dorveren.Common.Controls.CommandBehavior
{
    /// <summary>
    /// Attached Command for a TreeViewDragDropTarget's ItemDragStarting event. There is no
    /// CommandParameter property, because the behavior passes the event args.
    /// </summary>
    public static class ItemDragStarting
    {
        // a dependency-optimized property that takes a behavior type
        public static readonly DependencyProperty ItemDragStartingCommandBehaviorProperty =
            DependencyProperty.RegisterAttached("ItemDragStartingCommandBehavior",
                typeof(ItemDragStartingBehavior),
                typeof(ItemDragStarting), null);

        // getter (by convention must be Get[name of the property]
        public static ItemDragStartingBehavior GetItemDragStartingCommandBehavior(DependencyObject dependencyObject)
        {
            return (ItemDragStartingBehavior)dependencyObject.GetValue(ItemDragStartingCommandBehaviorProperty);
        }

        // setter (by convention must be Set[name of the property]
        public static void SetItemDragStartingCommandBehavior(DependencyObject dependencyObject, ItemDragStartingBehavior behavior)
        {
            dependencyObject.SetValue(ItemDragStartingCommandBehaviorProperty, behavior);
        }

        // a dependency-optimized <b>command</b> property, which enables to set a command for ItemDragStarting to trigger
        public static readonly DependencyProperty CommandProperty =
            DependencyProperty.RegisterAttached("Command",
                typeof(ICommand),
                typeof(ItemDragStarting),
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
            // and ignored.
            var targetObject = dependencyObject as TreeViewDragDropTarget;
            if (targetObject != null)
            {
                // This reuses the stored behavior, so a new Command replaces the old one without a
                // second ItemDragStarting subscription.
                var behavior = GetOrCreateBehavior(targetObject);
                // A null value, or one that is not an ICommand, becomes a null command, while the
                // behavior stays subscribed.
                behavior.Command = e.NewValue as ICommand;
            }
        }

        // helper to get or create a command behavior
        private static ItemDragStartingBehavior GetOrCreateBehavior(TreeViewDragDropTarget targetObject)
        {
            // The behavior lives on the drop target itself, so each target has at most one.
            var behavior = targetObject.GetValue(ItemDragStartingCommandBehaviorProperty) as ItemDragStartingBehavior;

            if (behavior == null)
            {
                // The constructor subscribes to ItemDragStarting, so this must run only when no
                // behavior is stored yet.
                behavior = new ItemDragStartingBehavior(targetObject);
                targetObject.SetValue(ItemDragStartingCommandBehaviorProperty, behavior);
            }

            return behavior;
        }
    }
}
