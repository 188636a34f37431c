using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace Dorveren.Common.Controls.CommandBehavior
{
    /// <summary>
    /// Attached Command and CommandParameter for DataGrid selection changes. Both setters share one
    /// behavior per grid, so they can be set in either order.
    /// </summary>
    public static class SelectionChanged
    {
        // a dependency-optimized property that takes a behavior type
        public static readonly DependencyProperty SelectionChangedCommandBehaviorProperty =
            DependencyProperty.RegisterAttached("SelectionChangedCommandBehavior",
                typeof(SelectionChangedBehavior),
                typeof(SelectionChanged), null);

        // getter (by convention must be Get[name of the property]
        public static SelectionChangedBehavior GetSelectionChangedCommandBehavior(DependencyObject dependencyObject)
        {
            return (SelectionChangedBehavior)dependencyObject.GetValue(SelectionChangedCommandBehaviorProperty);
        }

        // setter (by convention must be Set[name of the property]
        public static void SetSelectionChangedCommandBehavior(DependencyObject dependencyObject, SelectionChangedBehavior behavior)
        {
            dependencyObject.SetValue(SelectionChangedCommandBehaviorProperty, behavior);
        }

        // a dependency-optimized <b>command</b> property, which enables to set a command for SelectionChanged to trigger
        public static readonly DependencyProperty CommandProperty =
            DependencyProperty.RegisterAttached("Command",
                typeof(ICommand),
                typeof(SelectionChanged),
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
        // if the target object is a DataGrid, it creates a command behavior and
        // attached it to the property commandBehavior property, and/or sets the targetObject
        private static void OnSetCommandCallback(DependencyObject dependencyObject, DependencyPropertyChangedEventArgs e)
        {
            // Only a DataGrid is hooked. On any other element the value is stored and ignored.
            var targetObject = dependencyObject as DataGrid;
            if (targetObject != null)
            {
                // Both callbacks go through this helper, so Command and CommandParameter always
                // land on the same behavior instance.
                var behavior = GetOrCreateBehavior(targetObject);
                // A null value, or one that is not an ICommand, becomes a null command. The
                // existing behavior and its SelectionChanged subscription stay in place.
                behavior.Command = e.NewValue as ICommand;
            }
        }

        // a dependency-optimized <b>command parameter</b> property, which enables to set a command parameter for SelectionChanged to trigger
        public static readonly DependencyProperty CommandParameterProperty =
            DependencyProperty.RegisterAttached("CommandParameter",
                typeof(object),
                typeof(SelectionChanged),
                new PropertyMetadata(OnSetCommandParameterCallback));

        // getter (by convention must be Get[name of the property]
        public static object GetCommandParameter(DependencyObject dependencyObject)
        {
            return dependencyObject.GetValue(CommandParameterProperty);
        }

        // setter (by convention must be Set[name of the property]
        public static void SetCommandParameter(DependencyObject dependencyObject, object commandParameter)
        {
            dependencyObject.SetValue(CommandParameterProperty, commandParameter);
        }

        // if the target object is a DataGrid, it creates a command behavior and
        // passes the command parameter on to it
        private static void OnSetCommandParameterCallback(DependencyObject dependencyObject, DependencyPropertyChangedEventArgs e)
        {
            // This uses the same DataGrid check as for Command. If the parameter is set first, it
            // creates the behavior, and the later Command setter finds it.
            var targetObject = dependencyObject as DataGrid;
            if (targetObject != null)
            {
                var behavior = GetOrCreateBehavior(targetObject);
                // The parameter is kept as given and passed unchanged to every later execution,
                // whatever the new selection is.
                behavior.CommandParameter = e.NewValue;
            }
        }

        // helper to get or create a command behavior
        private static SelectionChangedBehavior GetOrCreateBehavior(DataGrid control)
        {
            var behavior = control.GetValue(SelectionChangedCommandBehaviorProperty) as SelectionChangedBehavior;

            if (behavior == null)
            {
                // Creating the behavior subscribes to SelectionChanged, so this must happen at
                // most once per grid.
                behavior = new SelectionChangedBehavior(control);
                control.SetValue(SelectionChangedCommandBehaviorProperty, behavior);
            }

            return behavior;
        }
    }
}
