using System.Windows;
using System.Windows.Input;

namespace Dorveren.Common.Controls.CommandBehavior
{
    // attaches properties to ItemExpanded events
    public static class ItemExpanded
    {
        // a dependency-optimized property that takes a behavior type
        public static readonly DependencyProperty ItemExpandedCommandBehaviorProperty =
            DependencyProperty.RegisterAttached("ItemExpandedCommandBehavior",
                typeof(ItemExpandedBehavior),
                typeof(ItemExpanded), null);

        // getter (by convention must be Get[name of the property]
        public static ItemExpandedBehavior GetItemExpandedCommandBehavior(DependencyObject dependencyObject)
        {
            return (ItemExpandedBehavior)dependencyObject.GetValue(ItemExpandedCommandBehaviorProperty);
        }

        // setter (by convention must be Set[name of the property]
        public static void SetItemExpandedCommandBehavior(DependencyObject dependencyObject, ItemExpandedBehavior behavior)
        {
            dependencyObject.SetValue(ItemExpandedCommandBehaviorProperty, behavior);
        }

        // a dependency-optimized <b>command</b> property, which enables to set a command for ItemExpanded to trigger
        public static readonly DependencyProperty CommandProperty =
            DependencyProperty.RegisterAttached("Command",
                typeof(ICommand),
                typeof(ItemExpanded),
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
        // if the target object is a TreeView, it creates a command behavior and
        // attached it to the property commandBehavior property, and/or sets the targetObject
        private static void OnSetCommandCallback(DependencyObject dependencyObject, DependencyPropertyChangedEventArgs e)
        {
            // Only a TreeView gets a behavior. On other elements the Command value is stored but
            // no event is hooked.
            var targetObject = dependencyObject as TreeView;
            if (targetObject != null)
            {
                // This reuses the tree's existing behavior, so reassigning Command keeps a single
                // ItemExpanded subscription.
                var behavior = GetOrCreateBehavior(targetObject);
                // A null value, or one that is not an ICommand, becomes a null command, while the
                // behavior stays attached.
                behavior.Command = e.NewValue as ICommand;
            }
        }

        // helper to get or create a command behavior
        private static ItemExpandedBehavior GetOrCreateBehavior(TreeView targetObject)
        {
            // The behavior is stored on the tree itself, so each tree carries at most one.
            var behavior = targetObject.GetValue(ItemExpandedCommandBehaviorProperty) as ItemExpandedBehavior;

            if (behavior == null)
            {
                // The constructor subscribes to ItemExpanded, so it must run only once per tree.
                behavior = new ItemExpandedBehavior(targetObject);
                targetObject.SetValue(ItemExpandedCommandBehaviorProperty, behavior);
            }

            return behavior;
        }
    }
}
