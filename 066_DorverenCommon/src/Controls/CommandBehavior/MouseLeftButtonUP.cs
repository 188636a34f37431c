/*
 * Runs an ICommand when the left mouse button is released over a TreeView, set up from XAML
 * through the Command attached property. Its change callback fetches or creates one
 * MouseLeftButtonUPBehavior per TreeView, stored in the MouseLeftButtonUPCommandBehavior attached
 * property, and assigns the new command to it. The behavior subscribes to MouseLeftButtonUp when
 * constructed. On each release it passes the TreeView's DataContext as the command parameter and
 * then calls the inherited Prism ExecuteCommand.
 */
using Microsoft.Practices.Prism.Commands;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace Dorveren.Common.Controls.CommandBehavior
{
    public class MouseLeftButtonUP
    {              
        public static readonly DependencyProperty MouseLeftButtonUPCommandBehaviorProperty =
           DependencyProperty.RegisterAttached("MouseLeftButtonUPCommandBehavior", typeof(MouseLeftButtonUPBehavior), typeof(MouseLeftButtonUP), null);

        public static MouseLeftButtonUPBehavior GetMouseLeftButtonUPCommandBehaviorPropertyCommandBehavior(DependencyObject dependencyObject)
        {
            return (MouseLeftButtonUPBehavior)dependencyObject.GetValue(MouseLeftButtonUPCommandBehaviorProperty);
        }

        public static void SetMouseLeftButtonUPCommandBehaviorPropertyCommandBehavior(DependencyObject dependencyObject, MouseLeftButtonUPBehavior behavior)
        {
            dependencyObject.SetValue(MouseLeftButtonUPCommandBehaviorProperty, behavior);
        }

        public static readonly DependencyProperty CommandProperty =
         DependencyProperty.RegisterAttached("Command", typeof(ICommand), typeof(MouseLeftButtonUP), new PropertyMetadata(OnSetCommandCallback));
   
        public static ICommand GetCommand(DependencyObject dependencyObject)
        {
            return (ICommand)dependencyObject.GetValue(CommandProperty);
        }

        public static void SetCommand(DependencyObject dependencyObject, ICommand command)
        {
            dependencyObject.SetValue(CommandProperty, command);
        }

        /// <summary>
        /// Only TreeView targets get a behavior, so setting Command on any other element has no
        /// effect. A value that is null or is not an ICommand clears the behavior's Command.
        /// </summary>
        private static void OnSetCommandCallback(DependencyObject dependencyObject, DependencyPropertyChangedEventArgs e)
        {
            TreeView targetObject = dependencyObject as TreeView ;
            if (targetObject != null)
            {
                MouseLeftButtonUPBehavior behavior = GetOrCreateBehavior(targetObject);
                behavior.Command = e.NewValue as ICommand;
            }
        }

        /// <summary>
        /// Reuses the stored behavior when one exists, so changing Command later does not add a
        /// second MouseLeftButtonUp handler.
        /// </summary>
        private static MouseLeftButtonUPBehavior GetOrCreateBehavior(TreeView targetObject)
        {
            MouseLeftButtonUPBehavior behavior = targetObject.GetValue(MouseLeftButtonUPCommandBehaviorProperty) as MouseLeftButtonUPBehavior;
            if (behavior == null)
            {
                behavior = new MouseLeftButtonUPBehavior(targetObject);
                targetObject.SetValue(MouseLeftButtonUPCommandBehaviorProperty, behavior);
            }
            return behavior;
        }
    }

    public class MouseLeftButtonUPBehavior : CommandBehaviorBase<TreeView>
    {
        public MouseLeftButtonUPBehavior(TreeView targetObject)
            : base(targetObject)
        {
            targetObject.MouseLeftButtonUp += new MouseButtonEventHandler(TargetObject_MouseLeftButtonUP);
        }

        /// <summary>
        /// No CommandParameter attached property exists here, so the parameter always comes from
        /// the sender's DataContext at the moment of release. For example, a TreeView whose
        /// DataContext is a view model V hands V to the command, and a later DataContext change
        /// takes effect on the next release.
        /// </summary>
        public void TargetObject_MouseLeftButtonUP(object sender, RoutedEventArgs e)
        {
            this.CommandParameter = ((FrameworkElement)sender).DataContext;
            this.ExecuteCommand();
        }
    }
}
