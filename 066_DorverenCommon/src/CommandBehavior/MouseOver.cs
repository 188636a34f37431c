/*
 * Runs an ICommand when the mouse pointer enters a Control, set up from XAML through the Command
 * and CommandParameter attached properties. Setting either property fires its change callback. The
 * callback fetches or creates the single MouseOverBehavior kept in the MouseOverCommandBehavior
 * attached property and copies the new value onto it, so both properties can be set in any order
 * and share one behavior. The behavior subscribes to MouseEnter when it is constructed and calls
 * the inherited Prism ExecuteCommand each time the pointer enters.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using Microsoft.Practices.Prism.Commands;

namespace Dorveren.Common.CommandBehavior
{
    public static class MouseOver
    {
        /// <summary>
        /// Holds the behavior instance for each control. It has no default metadata, so it reads
        /// null until GetOrCreateBehavior fills it.
        /// </summary>
        public static readonly DependencyProperty MouseOverCommandBehaviorProperty =
            DependencyProperty.RegisterAttached("MouseOverCommandBehavior", typeof(MouseOverBehavior), typeof(MouseOver), null);

        public static MouseOverBehavior GetMouseOverCommandBehavior(DependencyObject dependencyObject)
        {
            return (MouseOverBehavior)dependencyObject.GetValue(MouseOverCommandBehaviorProperty);
        }

        public static void SetMouseOverCommandBehavior(DependencyObject dependencyObject, MouseOverBehavior behavior)
        {
            dependencyObject.SetValue(MouseOverCommandBehaviorProperty, behavior);
        }

        public static readonly DependencyProperty CommandProperty =
           DependencyProperty.RegisterAttached("Command", typeof(ICommand), typeof(MouseOver), new PropertyMetadata(OnSetCommandCallback));

        public static ICommand GetCommand(DependencyObject dependencyObject)
        {
            return (ICommand)dependencyObject.GetValue(CommandProperty);
        }

        public static void SetCommand(DependencyObject dependencyObject, ICommand command)
        {
            dependencyObject.SetValue(CommandProperty, command);
        }

        /// <summary>
        /// Targets that are not a Control are ignored. A new value that is null or is not an
        /// ICommand leaves the behavior with a null Command.
        /// </summary>
        private static void OnSetCommandCallback(DependencyObject dependencyObject, DependencyPropertyChangedEventArgs e)
        {
            Control targetObject = dependencyObject as Control;
            if (targetObject != null)
            {
                MouseOverBehavior behavior = GetOrCreateBehavior(targetObject);
                behavior.Command = e.NewValue as ICommand;
            }
        }

        /// <summary>
        /// 命令参数
        /// </summary>
        public static readonly DependencyProperty CommandParameterProperty =
            DependencyProperty.RegisterAttached("CommandParameter", typeof(object), typeof(MouseOver),
                new PropertyMetadata(OnSetCommandParameterCallback));
        public static object GetCommandParameter(DependencyObject dependencyObject)
        {
            return dependencyObject.GetValue(CommandParameterProperty);
        }

        public static void SetCommandParameter(DependencyObject dependencyObject, object commandParameter)
        {
            dependencyObject.SetValue(CommandParameterProperty, commandParameter);
        }

        /// <summary>
        /// Uses the same lookup as the command callback. The parameter is stored as it is,
        /// including null.
        /// </summary>
        private static void OnSetCommandParameterCallback(DependencyObject dependencyObject, DependencyPropertyChangedEventArgs e)
        {
            Control targetObject = dependencyObject as Control;
            if (targetObject != null)
            {
                MouseOverBehavior behavior = GetOrCreateBehavior(targetObject);
                behavior.CommandParameter = e.NewValue;
            }
        }

        /// <summary>
        /// Creating the behavior only when the slot is empty keeps one MouseEnter subscription per
        /// control, even when Command and CommandParameter are both set or are changed many times.
        /// </summary>
        private static MouseOverBehavior GetOrCreateBehavior(Control control)
        {
            MouseOverBehavior behavior = control.GetValue(MouseOverCommandBehaviorProperty) as MouseOverBehavior;
            if (behavior == null)
            {
                behavior = new MouseOverBehavior(control);
                control.SetValue(MouseOverCommandBehaviorProperty, behavior);
            }
            return behavior;
        }
    }

    public class MouseOverBehavior : CommandBehaviorBase<Control>
    {
        public MouseOverBehavior(Control control)
            : base(control)
        {
            control.MouseEnter += ControlMouseEnter;
        }

        /// <summary>
        /// Fires on every entry, so moving the pointer out and back in runs the command again.
        /// </summary>
        private void ControlMouseEnter(object sender, MouseEventArgs e)
        {
             this.ExecuteCommand();
        }
    }
}
