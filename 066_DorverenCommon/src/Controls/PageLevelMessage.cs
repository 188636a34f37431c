using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Collections.ObjectModel;
using Dorveren.Common.Helpers;

namespace Dorveren.Common.Controls
{
    /// <summary>
    /// This class allows a developer to display a message to the user in an animated way across the top of any content.
    /// There are two main properties that you need to set prior to using the control: PageLevelMessageItems and MessageType
    /// The PageLevelMessageItems property allows you to set a list of PageLevelMessageItem.  When the template is applied, these page level messages
    /// are added to the message StackPanel as visual elements.  The MessageType property allows you to define this message
    /// as either an Info message or an Error message.  Info message fade away over a specific duration, while Error messages are static.
    /// 
    /// In order to use the control, you simply need to create a PageLevelMessage object and add it to a StackPanel.
    /// e.g. PageLevelMessage pageMessage = new PageLevelMessage(MessageType.Error);
    ///      pageMessage.Show("A Major Error Occurred", "Blah blah blah blah blah blah blah blah blah blah", 0);
    ///      myStackPanel.Children.Add(pageMessage);
    /// </summary>
    public class PageLevelMessage : Control
    {
        /// <summary>
        /// Holds the template's message StackPanel; stays null until OnApplyTemplate runs, which is
        /// why the SizeChanged handler checks it.
        /// </summary>
        private StackPanel pageMessage;
        private StackPanel parentStackPanel;
        private MessageType msgType;
        private int messageDuration;

        public PageLevelMessageCollection PageLevelMessageItems
        {
            get { return GetValue(PageLevelMessageItemsProperty) as PageLevelMessageCollection; }
            set { SetValue(PageLevelMessageItemsProperty, value); }
        }

        /// <summary>
        /// Registered as a static field, so Register runs once for the type. Each control is
        /// given its own collection in the constructor, so controls do not share messages.
        /// </summary>
        public static readonly DependencyProperty PageLevelMessageItemsProperty =
            DependencyProperty.Register("PageLevelMessageItems", typeof(PageLevelMessageCollection), typeof(PageLevelMessage), new PropertyMetadata(new PageLevelMessageCollection()));

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="msgType">MessageType defines whether to show an Error or Information message.</param>
        public PageLevelMessage(MessageType msgType)
        {
            this.msgType = msgType;
            this.PageLevelMessageItems = new PageLevelMessageCollection();
            // Starts fully transparent so nothing shows until StartSlideAnimation raises Opacity
            // to 1.
            this.Opacity = 0;

            // I need to do this because the timing of templates happening seems to be different on Firefox vs. other browsers.
            // This sizchanged event occurs more frequently to ensure that the styling is applied correctly.
            // Also, because this control does not have a fixed size, the stacks on Firefox are not initialized correctly the first time, thus the style error.
            // This event simply sets the width of the message StackPanel to accomodate the background of the Page Level Message.
            this.SizeChanged += (sender, e) =>
            {
                // The 62-pixel check keeps the computed width from going negative. For example, an
                // ActualWidth of 500 gives a stack width of 438, while a width of 40 is skipped.
                if (pageMessage != null && this.ActualWidth >= 62)
                {
                    pageMessage.Width = this.ActualWidth - 62;
                }
           };
        }


        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();

            // Update looks this part up again on its own, so this field only serves the
            // SizeChanged width fix.
            pageMessage = GetTemplateChild("PageLevelMessageStack") as StackPanel;
            Button dismissButton = GetTemplateChild("DismissButton") as Button;
            dismissButton.Click += DismissButton_Click;

            // The nearest StackPanel ancestor is captured here because Dismiss removes the control
            // from it later. This only works once the control is already in the visual tree.
            parentStackPanel = CommonUtils.FindUpVisualTree<StackPanel>(this);
            
            GradientStop gsColor = (GradientStop)GetTemplateChild("GradientColor");
            Image msgIcon = (Image)GetTemplateChild("MessageIcon");
            ImageSourceConverter converter = new ImageSourceConverter();

            if (this.msgType == MessageType.Error)
            {
                gsColor.Color = Color.FromArgb(255, 246, 219, 204);
                msgIcon.Source = (ImageSource)converter.ConvertFromString("/Dorveren.Common.Controls;component/Assets/DialogBox/icn_dialog_message_error_16x16.png");
            }
            else
            {
                gsColor.Color = Color.FromArgb(255, 195, 204, 227);
                msgIcon.Source = (ImageSource)converter.ConvertFromString("/Dorveren.Common.Controls;component/Assets/DialogBox/icn_dialog_message_info_16x16.png");
            }

            // The items have to exist before the template is applied. Show must be called before
            // the control enters the tree, or only items already present are shown.
            Update();
            
            // Reads messageDuration, so Show's duration must already be set when the template is
            // applied.
            AutoDismiss();
        }

        private void DismissButton_Click(object sender, System.EventArgs e)
        {
            Dismiss();
        }


        /// <summary>
        /// This class is a page level message helper/wrapper.  This assume that you want a title and a body for your message.
        /// </summary>
        public class PageLevelMessageCollection : ObservableCollection<PageLevelMessageItem>
        {
            public PageLevelMessageCollection() { }

        }
        
        /// <summary>
        /// This is a user-friendly method of the PageLevelMessageItems property.  This provides a simple method so that users don't need to strongly-type native objects.  The user simply supplies the title
        /// and describes the error.
        /// </summary>
        /// <param name="title">The title of the page level message to display.</param>
        /// <param name="text">Typically used to describe an error that has occurred.</param>
        /// <param name="duration">The number of seconds after which an Info message fades away.</param>
        public void Show(string title, string text, int duration)
        {
            // Show only adds to the collection. The items become visible when Update runs, which
            // happens inside OnApplyTemplate.
            PageLevelMessageItem i = new PageLevelMessageItem(title, text);
            // The last Show call wins, so a later call replaces the duration for every item.
            this.messageDuration = duration;
            this.PageLevelMessageItems.Add(i);
        }

        /// <summary>
        /// Updates the list of PageLevelMessages by clearing the current collection and iterating over the collection of items in PageLevelMessageItems.
        /// </summary>
        public void Update()
        {
            StackPanel stackPanel = GetTemplateChild("PageLevelMessageStack") as StackPanel;
            // Clearing first means repeated calls rebuild the list instead of adding duplicate
            // children. If the collection is empty, the stack is left blank and no animation
            // starts.
            stackPanel.Children.Clear();
            foreach (PageLevelMessageItem plmi in PageLevelMessageItems)
            {
                stackPanel.Children.Add(plmi);
                // Runs once per item, so the opacity and slide storyboards restart for each one.
                // With three items they begin three times.
                StartSlideAnimation();
            }
        }

        #region Animation Methods
        private void StartSlideAnimation()
        {
            // A zero-length duration makes the opacity jump straight to 1. The visible motion
            // comes from the template's slide storyboard.
            Duration duration = new Duration(TimeSpan.FromSeconds(0));
            DoubleAnimation animation = new DoubleAnimation();
            animation.Duration = duration;

            Storyboard sb = new Storyboard();
            sb.Duration = duration;
            sb.Children.Add(animation);            
            Storyboard.SetTarget(animation, this);
            Storyboard.SetTargetProperty(animation, new PropertyPath("Opacity"));
            animation.To = 1;

            sb.Begin();
            Border border = GetTemplateChild("border") as Border;
            Storyboard menuDisplay = border.Resources["SlideDownAnimation"] as Storyboard;
            menuDisplay.Begin();
        }

        private void Dismiss()
        {
            Border border = GetTemplateChild("border") as Border;
            Storyboard fadeAway = border.Resources["DisolveAnimation"] as Storyboard;
            // A new Completed handler is attached every time Dismiss runs. If the button is
            // clicked and the timer also fires, the removal logic runs more than once.
            fadeAway.Completed += (sender, args) =>
            {
                // Clearing the items empties this control's collection.
                this.PageLevelMessageItems.Clear();
                // This is an important step.  In order to use the PageLevelMessage control internally, we need to remove the visual element when the animation has complete.
                this.parentStackPanel.Children.Remove(this);
            };
            fadeAway.Begin();
        }

        /// <summary>
        /// Auto dismisses (fades away) the current Info page level message after the given number of seconds.
        /// </summary>
        private void AutoDismiss()
        {
            // Only Info messages with a positive duration close themselves. Errors, and any
            // duration of zero or less, stay until the user dismisses them.
            if (this.msgType == MessageType.Info && this.messageDuration > 0)
            {
                Storyboard sb = GetTemplateChild("Timer") as Storyboard;
                // The duration is in whole seconds; for example, 5 gives a five-second timer
                // before the fade begins.
                sb.Duration = new Duration(new TimeSpan(0, 0, this.messageDuration));
                sb.Completed += (sender, args) =>
                {
                    Dismiss();
                };
                sb.Begin();
            }
        }
        #endregion
    }

    
}
