using System.Windows;
using System.Windows.Input;

namespace Dorveren.Common.Controls.CommandBehavior
{
    // attaches properties to MouseLeftButtonDOWN events
    public class MouseLeftButtonDOWN
    {
        // a dependency-optimized property that takes a behavior type
        public static readonly DependencyProperty MouseLeftButtonDOWNCommandBehaviorProperty =
            DependencyProperty.RegisterAttached("MouseLeftButtonDOWNCommandBehavior",
                typeof(MouseLeftButtonDOWNBehavior),
                typeof(MouseLeftButtonDOWN), null);

        // getter (by convention must be Get[name of the property]
        public static MouseLeftButtonDOWNBehavior GetMouseLeftButtonDOWNCommandBehaviorPropertyCommandBehavior(DependencyObject dependencyObject)
        {
            return (MouseLeftButtonDOWNBehavior)dependencyObject.GetValue(MouseLeftButtonDOWNCommandBehaviorProperty);
        }

        // setter (by convention must be Set[name of the property]
        public static void SetMouseLeftButtonDOWNCommandBehaviorPropertyCommandBehavior(DependencyObject dependencyObject, MouseLeftButtonUPBehavior behavior)
        {
            dependencyObject.SetValue(MouseLeftButtonDOWNCommandBehaviorProperty, behavior);
        }

        // a dependency-optimized <b>command</b> property, which enables to set a command for MouseLeftButtonDOWN to trigger
        public static readonly DependencyProperty CommandProperty =
            DependencyProperty.RegisterAttached("Command",
                typeof(ICommand),
                typeof(MouseLeftButtonDOWN),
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
            // Only a TreeView gets a behavior. On any other element the Command value is stored
            // but no event is hooked, so nothing ever runs.
            var targetObject = dependencyObject as TreeView;
            if (targetObject != null)
            {
                // This reuses the behavior already stored on this tree, so setting Command again
                // swaps the command instead of adding a second event subscription.
                var behavior = GetOrCreateBehavior(targetObject);
                // A null value, or one that is not an ICommand, becomes a null command here. The
                // behavior and its event hook stay attached.
                behavior.Command = e.NewValue as ICommand;
            }
        }

        // helper to get or create a command behavior
        private static MouseLeftButtonDOWNBehavior GetOrCreateBehavior(TreeView targetObject)
        {
            // The behavior lives in the tree's own attached behavior property, so one tree carries
            // at most one behavior of this kind.
            var behavior = targetObject.GetValue(MouseLeftButtonDOWNCommandBehaviorProperty) as MouseLeftButtonDOWNBehavior;

            if (behavior == null)
            {
                // The constructor subscribes to the mouse event, so this branch must run at most
                // once per tree. Storing the behavior right away makes later calls find it.
                behavior = new MouseLeftButtonDOWNBehavior(targetObject);
                targetObject.SetValue(MouseLeftButtonDOWNCommandBehaviorProperty, behavior);
            }

            return behavior;
        }
    }
}
