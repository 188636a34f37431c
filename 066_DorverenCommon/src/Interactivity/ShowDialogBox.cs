/*
 * A trigger action that opens a DialogBox with the bound title, messages and dialog type when its
 * trigger fires. By default the trigger is a left mouse press on any UIElement or a Click on a
 * button. When CallBackMethod names a method, the action listens for the dialog's Closed event. It
 * then uses reflection to call that public method by name on the associated element's DataContext.
 * The method gets either no arguments, or the element plus a DialogEventArgs holding the result
 * and the cancel flag.
 */
using System;
using System.Windows;
using System.Windows.Controls.Primitives;
using System.Windows.Interactivity;
using Dorveren.Common.Controls;
using Dorveren.Common.Controls.Interaction;

namespace Dorveren.Common.Interactivity
{
    [DefaultTrigger(typeof(UIElement), typeof(EventTrigger), "MouseLeftButtonDown")]
    [DefaultTrigger(typeof(ButtonBase), typeof(EventTrigger), "Click")]
    public class ShowDialogBox : TriggerAction<FrameworkElement>
    {
        /// <summary>
        /// The dialog shown by the most recent Invoke; each Invoke replaces it, and the callback
        /// path clears it after the dialog closes.
        /// </summary>
        DialogBox dialogBox;
        public static readonly DependencyProperty TitleProperty =
                DependencyProperty.Register("Title", typeof(string), typeof(ShowDialogBox), new PropertyMetadata(string.Empty));

        public static readonly DependencyProperty ShortMessageProperty =
            DependencyProperty.Register("ShortMessage", typeof(string), typeof(ShowDialogBox), new PropertyMetadata(string.Empty));

        public static readonly DependencyProperty DetailedMessageProperty =
            DependencyProperty.Register("DetailedMessage", typeof(string), typeof(ShowDialogBox), new PropertyMetadata(string.Empty));

        public static readonly DependencyProperty DialogTypeProperty =
            DependencyProperty.Register("DialogType", typeof(DialogType), typeof(ShowDialogBox), new PropertyMetadata(DialogType.Info));

        /// <summary>
        /// Name of a public method on the DataContext to call after the dialog closes; an empty
        /// string means no callback runs and no Closed handler is attached.
        /// </summary>
        public static readonly DependencyProperty CallBackMethodProperty =
            DependencyProperty.Register("CallBackMethod", typeof(string), typeof(ShowDialogBox), new PropertyMetadata(string.Empty));

        public string Title
        {
            get { return (string)GetValue(TitleProperty); }
            set { SetValue(TitleProperty, value); }
        }

        public string ShortMessage
        {
            get { return (string)GetValue(ShortMessageProperty); }
            set { SetValue(ShortMessageProperty, value); }
        }

        public string DetailedMessage
        {
            get { return (string)GetValue(DetailedMessageProperty); }
            set { SetValue(DetailedMessageProperty, value); }
        }

        public DialogType DialogType
        {
            get { return (DialogType)GetValue(DialogTypeProperty); }
            set { SetValue(DialogTypeProperty, value); }
        }

        public string CallBackMethod
        {
            get { return (string)GetValue(CallBackMethodProperty); }
            set { SetValue(CallBackMethodProperty, value); }
        }

        protected override void Invoke(object parameter)
        {
            dialogBox = new DialogBox();

            //If the application needs to recieve the DialogResult execute the call back method
            if (!string.IsNullOrEmpty(this.CallBackMethod))
            {
                dialogBox.Closed += new EventHandler(DialogHandler);
            }

            dialogBox.Show(Title, ShortMessage, DetailedMessage, DialogType);
        }

        /// <summary>
        /// A dialog that closes with a null DialogResult passes false as the result.
        /// </summary>
        private void DialogHandler(object sender, EventArgs e)
        {
            DialogBox dialog = (DialogBox)sender;

            this.CallMethod(dialog.DialogResult.GetValueOrDefault(), dialog.WasCanceled);
        }

        private void CallMethod(bool result, bool wasCanceled)
        {
            dialogBox.Closed += new EventHandler(DialogHandler);
            dialogBox = null;

            // The DataContext is read when the dialog closes, not when it opened, so a context
            // swapped in while the dialog is open is the one that gets called.
            object context = this.AssociatedObject.DataContext;
            if (context != null)
            {
                // Looking up by name alone finds only public methods, and throws
                // AmbiguousMatchException if the name is overloaded on the context's type.
                System.Reflection.MethodInfo methodInfo = context.GetType().GetMethod(this.CallBackMethod);
                if (methodInfo != null)
                {
                    System.Reflection.ParameterInfo[] paramInfo = methodInfo.GetParameters();
                    // Only methods with zero or two parameters are called; a method with any other
                    // parameter count is found but silently skipped.
                    if (paramInfo.Length == 0)
                    {
                        methodInfo.Invoke(context, null);
                    }
                    else if (paramInfo.Length == 2 && this.AssociatedObject != null)
                    {
                        // The two-argument form mirrors an event handler: a method such as
                        // Confirm(object sender, DialogEventArgs e) receives the associated
                        // element and the result, with a null DialogResult arriving as false.
                        methodInfo.Invoke(context, new object[] { this.AssociatedObject, new DialogEventArgs(result, wasCanceled) });
                    }
                }
            }
        }
    }
}
