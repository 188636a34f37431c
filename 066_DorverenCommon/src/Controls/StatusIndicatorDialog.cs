/*
 * Shows a modal progress dialog built on ChildWindow, with a wait message, a progress bar and a
 * loading message that follows the Value property. Show sets the title and messages before
 * displaying. OnApplyTemplate copies those values, plus the plain Minimum, Maximum and
 * IsIndeterminate settings, into the template parts, and OnValueChanged then updates the bar and
 * text as Value moves. The dialog ends through Completed, which sets DialogResult to true, or
 * through either exit button, which sets WasCanceled and sets DialogResult to false.
 */
using System.Windows;
using System.Windows.Controls;
using Dorveren.Common.Controls.Helpers;

namespace Dorveren.Common.Controls
{
    /// <summary>
    /// A class providing simple status indicator controls
    /// </summary>
    public class StatusIndicatorDialog : ChildWindow
    {
        public static readonly DependencyProperty WaitMessageProperty = DependencyProperty.Register("WaitMessage", typeof(string), typeof(StatusIndicatorDialog), new PropertyMetadata("Please Wait"));
        /// <summary>
        /// The default contains a {0} placeholder that OnValueChanged fills with the new Value,
        /// giving "40 % Completed..." for a Value of 40.
        /// </summary>
        public static readonly DependencyProperty LoadingMessageProperty = DependencyProperty.Register("LoadingMessage", typeof(string), typeof(StatusIndicatorDialog), new PropertyMetadata("{0} % Completed..."));
        public static readonly DependencyProperty CompletedMessageProperty = DependencyProperty.Register("CompletedMessage", typeof(string), typeof(StatusIndicatorDialog), new PropertyMetadata("Loading Complete..."));
        public static readonly DependencyProperty ValueProperty = DependencyProperty.Register("Value", typeof(double), typeof(StatusIndicatorDialog), new PropertyMetadata(0.0, OnValueChanged));


        public static readonly DependencyProperty CloseButtonVisibilityProperty = DependencyProperty.Register("CloseButtonVisibility", typeof(Visibility), typeof(StatusIndicatorDialog), new PropertyMetadata(System.Windows.Visibility.Visible));


        /// <summary>
        /// A plain field rather than a dependency property, so it is read only when the template is
        /// applied and by OnValueChanged; changing it afterwards does not update the progress bar.
        /// </summary>
        private bool isIndeterminate;
        public bool IsIndeterminate
        {
            get { return isIndeterminate; }
            set { isIndeterminate = value; }
        }

        public string WaitMessage
        {
            get { return (string)GetValue(WaitMessageProperty); }
            set { SetValue(WaitMessageProperty, value); }
        }
        public string LoadingMessage
        {
            get { return (string)GetValue(LoadingMessageProperty); }
            set { SetValue(LoadingMessageProperty, value); }
        }
        public string CompletedMessage
        {
            get { return (string)GetValue(CompletedMessageProperty); }
            set { SetValue(CompletedMessageProperty, value); }
        }
        public double Value
        {
            get { return (double)GetValue(ValueProperty); }
            set { SetValue(ValueProperty, value); }
        }
        
        /// <summary>
        /// Minimum and Maximum default to 0.0 and are copied to the progress bar only in
        /// OnApplyTemplate, so set them before the dialog is shown.
        /// </summary>
        private double maximum;
        public double Maximum
        {
            get { return maximum; }
            set { maximum = value; }
        }

        private double minimum;
        public double Minimum
        {
            get { return minimum; }
            set { minimum = value; }
        }

        public Visibility CloseButtonVisibility
        {
            get { return (Visibility)GetValue(CloseButtonVisibilityProperty); }
            set { SetValue(CloseButtonVisibilityProperty, value); }
        }

        ProgressBar progressBar;
        TextBox loadingMessageTextBox;
        /// <summary>
        /// Set to true by the exit buttons and to false by Completed; it stays false if neither
        /// runs.
        /// </summary>
        private bool wasCanceled;
        public bool WasCanceled
        {
            get { return wasCanceled; }
        }

        /// <summary>
        /// Set to true in the constructor; when false, OnApplyTemplate collapses the Chrome part
        /// before calling the base method.
        /// </summary>
        public bool IsMovable{ get; set; }
        public Button ExitButton;
        public Button ExitButton2;

        public StatusIndicatorDialog()
        {
            this.DefaultStyleKey = typeof(StatusIndicatorDialog);
            IsMovable = true;
        }
        /// <summary>
        /// The properties are set before Show so that OnApplyTemplate, when the template is
        /// applied, reads the new messages and indeterminate setting.
        /// </summary>
        public void Show(string title, string waitMessage, string loadingMessage, string completedMessage, bool isIndeterminate)
        {
            this.Title = title;

            this.WaitMessage = waitMessage;
            this.LoadingMessage = loadingMessage;
            this.CompletedMessage = completedMessage;

            this.IsIndeterminate = isIndeterminate;

            this.Show();
        }

        public override void OnApplyTemplate()
        {
            var chrome = GetTemplateChild("Chrome") as Border;
            if (chrome != null && IsMovable == false)
            {
                chrome.Visibility = Visibility.Collapsed;
            }

            base.OnApplyTemplate();
            
            ExitButton = GetTemplateChild("ExitButton") as Button;
                        
            if (ExitButton != null)
            {
                ExitButton.Click += new RoutedEventHandler(ExitButton_Click);               
            }

            ExitButton2 = GetTemplateChild("ExitButton2") as Button;

            if (ExitButton2 != null)
            {
                ExitButton2.Click +=new RoutedEventHandler(ExitButton_Click);
            }

            // Both buttons are collapsed together; CloseButtonVisibility is read only here, so
            // later changes to it have no effect.
            if (CloseButtonVisibility == System.Windows.Visibility.Collapsed)
            {             
                ExitButton2.Visibility = (System.Windows.Visibility)Visibility.Collapsed;
                ExitButton.Visibility = (System.Windows.Visibility)Visibility.Collapsed;
            }

            // The wait text is copied once; the loading text box starts with the raw
            // LoadingMessage, placeholder included, until Value changes.
            TextBlock waitMessageTextBlock = GetTemplateChild("WaitMessageTextBlock") as TextBlock;

            if (waitMessageTextBlock != null)
            {
                waitMessageTextBlock.Text = this.WaitMessage;
            }

            loadingMessageTextBox = GetTemplateChild("LoadingMessageTextBox") as TextBox;

            if (loadingMessageTextBox != null)
            {
                loadingMessageTextBox.Text = this.LoadingMessage;
            }

            // Value is copied here because OnValueChanged skips any change made before the
            // template parts existed.
            progressBar = GetTemplateChild("ProgressBar") as ProgressBar;
            progressBar.Value = this.Value;
            progressBar.Minimum = this.Minimum;
            progressBar.Maximum = this.Maximum;
            progressBar.IsIndeterminate = this.IsIndeterminate;

            UpdateColor();
        }
        /// <summary>
        /// Reapplies the module header color to both the Chrome and Chrome2 parts, so it needs the
        /// template to have been applied.
        /// </summary>
        public void UpdateColor()
        {
            var chrome = GetTemplateChild("Chrome") as Border;
            var chrome2 = GetTemplateChild("Chrome2") as Border;

            chrome.Background = Helpers.ColorHelper.GetCurrentModuleHeaderColor();
            chrome2.Background = Helpers.ColorHelper.GetCurrentModuleHeaderColor();
        }

        private static void OnValueChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            StatusIndicatorDialog busy = (StatusIndicatorDialog)sender;

            // Before the template is applied there are no parts to update; OnApplyTemplate copies Value later.
            if (busy.loadingMessageTextBox == null || busy.progressBar == null)
            {
                return;
            }

            // In determinate mode, the new value is formatted into LoadingMessage and pushed to
            // the bar; in indeterminate mode, the text is reset to LoadingMessage and the bar
            // value is left alone. A null LoadingMessage gives empty text in determinate mode.
            if (busy.LoadingMessage != null)
            {
                if (busy.IsIndeterminate == true)
                {
                    busy.loadingMessageTextBox.Text = busy.LoadingMessage;
                }
                else
                {
                    // The value is passed as a string, so format specifiers such as {0:N0} in
                    // LoadingMessage do not apply to it; a Value of 40.5 shows as "40.5 %
                    // Completed...".
                    busy.loadingMessageTextBox.Text = string.Format(busy.LoadingMessage, e.NewValue.ToString());
                    busy.progressBar.Value = (double)e.NewValue;
                }
            }
            else
            {
                if (busy.IsIndeterminate == true)
                {
                    busy.loadingMessageTextBox.Text = busy.LoadingMessage;
                }
                else
                {
                    busy.loadingMessageTextBox.Text = string.Empty;
                    busy.progressBar.Value = (double)e.NewValue;
                }      
            }
        }

        void ExitButton_Click(object sender, RoutedEventArgs e)
        {
            // Setting DialogResult closes the ChildWindow and reports false as the result.
            this.wasCanceled = true;
            this.DialogResult = false;
        }

        /// <summary>
        /// Writes the loading text box directly, so the template must already be applied; setting
        /// DialogResult to true closes the dialog.
        /// </summary>
        public void Completed()
        {
            this.loadingMessageTextBox.Text = this.CompletedMessage;
            this.wasCanceled = false;
            this.DialogResult = true;
        }
    }

}
