using System.Windows;
using System.Windows.Input;

namespace Dorveren.Common.Controls.CommandBehavior
{
    // attaches properties to ItemClicked events
    public static class ItemClicked
    {
        // a dependency-optimized property that takes a behavior type
        public static readonly DependencyProperty ItemClickedCommandBehaviorProperty =
            DependencyProperty.RegisterAttached("ItemClickedCommandBehavior",
                typeof(ItemClickedBehavior),
                typeof(ItemClicked), null);

        // getter (by convention must be Get[name of the property]
        public static ItemClickedBehavior GetItemClickedCommandBehaviorPropertyCommandBehavior(DependencyObject dependencyObject)
        {
            return (ItemClickedBehavior)dependencyObject.GetValue(ItemClickedCommandBehaviorProperty);
        }

        // setter (by convention must be Set[name of the property]
        public static void SetItemClickedCommandBehaviorPropertyCommandBehavior(DependencyObject dependencyObject, ItemClickedBehavior behavior)
        {
            dependencyObject.SetValue(ItemClickedCommandBehaviorProperty, behavior);
        }

        // a dependency-optimized <b>command</b> property, which enables to set a command for ItemClicked to trigger
        public static readonly DependencyProperty CommandProperty =
            DependencyProperty.RegisterAttached("Command",
                typeof(ICommand),
                typeof(ItemClicked),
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
            // nothing is subscribed.
            var targetObject = dependencyObject as TreeView;
            if (targetObject != null)
            {
                // This reuses the tree's existing behavior, so a second Command assignment
                // replaces the command without a second ItemClicked subscription.
                var behavior = GetOrCreateBehavior(targetObject);
                // A null value, or one that is not an ICommand, becomes a null command, while the
                // behavior stays subscribed.
                behavior.Command = e.NewValue as ICommand;
            }
        }

        // helper to get or create a command behavior
        private static ItemClickedBehavior GetOrCreateBehavior(TreeView targetObject)
        {
            // The behavior is stored on the tree itself, which keeps it to one per tree.
            var behavior = targetObject.GetValue(ItemClickedCommandBehaviorProperty) as ItemClickedBehavior;

            if (behavior == null)
            {
                // The constructor subscribes to ItemClicked, so it must run only when no behavior
                // is stored yet.
                behavior = new ItemClickedBehavior(targetObject);
                targetObject.SetValue(ItemClickedCommandBehaviorProperty, behavior);
            }

            return behavior;
        }
    }
}
