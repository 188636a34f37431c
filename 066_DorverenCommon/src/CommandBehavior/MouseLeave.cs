/*
 * Attached properties let markup tie an ICommand and an optional parameter to a Control so that
 * the command runs when the mouse leaves it. Setting Command or CommandParameter fires a change
 * callback that finds or creates the control's single MouseLeaveBehavior and pushes the new value
 * into it. Because both callbacks share GetOrCreateBehavior, the two properties may be set in
 * either order and still reach the same behavior.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace Dorveren.Common.CommandBehavior
{
    /// <summary>
    /// Provides a way to invoke commands on an event.
    /// </summary>
    public static class MouseLeave
    {
        // Using a DependencyProperty as the backing store for CommandBehavior.  This enables animation, styling, binding, etc...
        public static readonly DependencyProperty MouseLeaveCommandBehaviorProperty =
            DependencyProperty.RegisterAttached("MouseLeaveCommandBehavior",
                typeof(MouseLeaveBehavior),
                typeof(MouseLeave), null);

        public static MouseLeaveBehavior GetMouseLeaveCommandBehavior(DependencyObject dependencyObject)
        {
            return (MouseLeaveBehavior)dependencyObject.GetValue(MouseLeaveCommandBehaviorProperty);
        }

        public static void SetMouseLeaveCommandBehavior(DependencyObject dependencyObject, MouseLeaveBehavior behavior)
        {
            dependencyObject.SetValue(MouseLeaveCommandBehaviorProperty, behavior);
        }

        // Using a DependencyProperty as the backing store for Command.  This enables animation, styling, binding, etc...
        public static readonly DependencyProperty CommandProperty =
            DependencyProperty.RegisterAttached("Command",
                typeof(ICommand),
                typeof(MouseLeave),
                new PropertyMetadata(OnSetCommandCallback));

        public static ICommand GetCommand(DependencyObject dependencyObject)
        {
            return (ICommand)dependencyObject.GetValue(CommandProperty);
        }

        public static void SetCommand(DependencyObject dependencyObject, ICommand command)
        {
            dependencyObject.SetValue(CommandProperty, command);
        }

        /// <summary>
        /// Runs on each change of Command; a null new value is passed on too, so clearing the
        /// property clears the behavior's command.
        /// </summary>
        private static void OnSetCommandCallback(DependencyObject dependencyObject, DependencyPropertyChangedEventArgs e)
        {
            var control = dependencyObject as Control;
            // Targets that are not Controls keep the stored value but never get a behavior, so
            // nothing ever fires for them.
            if (control != null)
            {
                var behavior = GetOrCreateBehavior(control);
                behavior.Command = e.NewValue as ICommand;
            }
        }

        // Using a DependencyProperty as the backing store for CommandParameter.  This enables animation, styling, binding, etc...
        public static readonly DependencyProperty CommandParameterProperty =
            DependencyProperty.RegisterAttached("CommandParameter", typeof(object), typeof(MouseLeave), new PropertyMetadata(OnSetCommandParameterCallback));

        public static object GetCommandParameter(DependencyObject dependencyObject)
        {
            return dependencyObject.GetValue(CommandParameterProperty);
        }

        public static void SetCommandParameter(DependencyObject dependencyObject, object commandParameter)
        {
            dependencyObject.SetValue(CommandParameterProperty, commandParameter);
        }

        /// <summary>
        /// The parameter is forwarded as is, so the behavior hands the latest value to the command
        /// on the next mouse leave.
        /// </summary>
        private static void OnSetCommandParameterCallback(DependencyObject dependencyObject, DependencyPropertyChangedEventArgs e)
        {
            var control = dependencyObject as Control;
            if (control != null)
            {
                var behavior = GetOrCreateBehavior(control);
                behavior.CommandParameter = e.NewValue;
            }
        }

        /// <summary>
        /// The lookup keeps one behavior per control. Without it, every property change would build
        /// a new behavior, and each one subscribes its own MouseLeave handler, so one leave would
        /// run the command several times.
        /// </summary>
        private static MouseLeaveBehavior GetOrCreateBehavior(Control control)
        {
            var behavior = control.GetValue(MouseLeaveCommandBehaviorProperty) as MouseLeaveBehavior;

            if (behavior == null)
            {
                behavior = new MouseLeaveBehavior(control);
                // Storing the behavior on the control is what lets later callbacks find it again.
                control.SetValue(MouseLeaveCommandBehaviorProperty, behavior);
            }

            return behavior;
        }
    }
}
