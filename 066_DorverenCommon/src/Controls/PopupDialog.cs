using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using Dorveren.Common.Resources;
using Dorveren.Common.Controls.Resources;
using Dorveren.Common.Controls.Helpers;

namespace Dorveren.Common.Controls
{
    /// <summary>
    /// Generic popup dialog box.
    /// Does not rely on browser windows, so will work in a Silverlight out-of-browser applications.
    /// </summary>
    /// <example>
    /// This is an example of how to create a Yes/No dialog box:
    /// The DialogButtonClicked event and the Button properties are optional. The DialogButtons property
    /// is required.
    /// <code region="PopupDialog 1" lang="C#">
    ///    PopupDialog popupDialog = new PopupDialog();
    ///    popupDialog.DialogButtons = DialogButtons.YesNo;
    ///    popupDialog.DialogButtonClicked += popupDialog_DialogButtonClicked;
    ///    popupDialog.Content = "Are you sure you want to do this?";
    ///    popupDialog.Show();
    /// </code>
    /// </example>
    /// <example>
    /// This example shows how to retrieve the content of the popup:
    /// <code region="PopupDialog 2" lang="C#">
    ///    void popupDialog_DialogButtonClicked(object sender, EventArgs e)
    ///    {
    ///        if (((PopupDialog)sender).ButtonResult == true)
    ///        {
    ///            // Yes was clicked, perform an action here.
    ///        }
    ///    }
    /// </code>
    /// </example>
    [TemplatePart(Name = Chrome, Type = typeof(Border))]
    [TemplatePart(Name = ContentPresenter, Type = typeof(ContentPresenter))]
    [TemplatePart(Name = ContentRoot, Type = typeof(Grid))]
    [TemplatePart(Name = ButtonStackPanel, Type = typeof(StackPanel))]
    public class PopupDialog : ChildWindow
    {
        #region Fields

        private const string Chrome = "Chrome";
        private const string ContentPresenter = "ContentPresenter";
        private const string ContentRoot = "ContentRoot";
        private const string ButtonStackPanel = "ButtonStackPanel";

        private Border chrome;
        private bool isLeftMouseOnChrome = false;
        private ContentPresenter popupContent;
        private Grid contentRoot;

        /// <summary>
        /// Defaults to DialogButtons.OK, the enum's first value, so an OK button is shown until a
        /// caller sets DialogButtons.
        /// </summary>
        public static readonly DependencyProperty DialogButtonsProperty = DependencyProperty.Register("DialogButtons", typeof(DialogButtons), typeof(PopupDialog), new PropertyMetadata(DialogButtons.OK));
        /// <summary>
        /// Defaults to true, so every standard button closes the dialog unless a caller turns this
        /// off to keep it open after a click.
        /// </summary>
        public static readonly DependencyProperty AutoDismissOnButtonClickProperty = DependencyProperty.Register("AutoDismissOnButtonClick", typeof(Boolean), typeof(PopupDialog), new PropertyMetadata(true));

        private StandardButton okButton = null;
        private StandardButton cancelButton = null;
        private StandardButton yesButton = null;
        private StandardButton noButton = null;
        private StandardButton closeButton = null;
        private StandardButton saveButton = null;
        protected StackPanel buttonStackPanel = null;
        private bool wasCanceled = false;
        private bool buttonResult = false;
        #endregion

        #region Constructors
        /// <summary>
        /// IsMovable is set here, before the template is applied, because OnApplyTemplate reads it
        /// to decide whether the drag chrome is shown and wired.
        /// </summary>
        public PopupDialog()
            : base()
        {
            this.DefaultStyleKey = typeof(PopupDialog);
            this.Padding = new Thickness(30.0, 40.0, 30.0, 40.0);
            this.IsMovable = true;
        }
        #endregion

        #region Protected Members
        /// <summary>
        /// Builds the control's visual tree.
        /// </summary>
        public override void OnApplyTemplate()
        {
            chrome = (Border)GetTemplateChild(Chrome);

            if (chrome != null)
            {
                // A non-movable dialog hides the chrome border entirely, so there is no title area
                // to drag.
                if (!this.IsMovable)
                {
                    chrome.Visibility = Visibility.Collapsed;
                }
                else
                {
                    chrome.MouseLeftButtonDown += Chrome_MouseLeftButtonDown;
                    chrome.MouseLeftButtonUp += Chrome_MouseLeftButtonUp;
                    chrome.MouseMove += Chrome_MouseMove;
                }
            }

            // The chrome handlers are attached before the base template logic runs, so they are in
            // place before the base class wires its own handling.
            base.OnApplyTemplate();

            buttonStackPanel = GetTemplateChild(ButtonStackPanel) as StackPanel;

            //There is a chance that we can set the button before the template is applied.
            //If so, make sure we apply it now. If no dialog buttons are set, don't do anything...
            //keep in mind that it is possible for a user to add her own X button and wire it up
            //to call Close, CloseClick, or whatever method you make public (in a derived class).
            SetCurrentButtons();

            Button exitButton = (Button)GetTemplateChild("ExitButton");        
            if (exitButton != null)
            {
                // Both exit buttons share one handler. An exit click counts as a cancel, just like
                // the Cancel button.
                exitButton.Click += new RoutedEventHandler(ExitButton_Click);
            }

            Button exitButton2 = (Button)GetTemplateChild("ExitButton2");        
            if (exitButton2 != null)
            {
                exitButton2.Click += new RoutedEventHandler(ExitButton_Click);
            }

            contentRoot = GetTemplateChild(ContentRoot) as Grid;
            popupContent = GetTemplateChild(ContentPresenter) as ContentPresenter;
            if (popupContent != null)
            {
                popupContent.SizeChanged += PopupContent_SizeChanged;
            }

            // UpdateColor casts and uses both "Chrome" and "Chrome2" with no null check, so a
            // template missing either part throws here.
            UpdateColor();
        }

        /// <summary>
        /// Updating color for the popups. This is not a Silverlight bound color since different color thematings are getting
        /// "hungover" when changing themes...so we need to call this method whenever the theme updates
        /// </summary>
        public void UpdateColor()
        {
            Border border = (Border)GetTemplateChild(PopupDialog.Chrome);
            border.Background = ColorHelper.GetCurrentModuleHeaderColor();

            Border border2 = (Border)GetTemplateChild("Chrome2");
            border2.Background = ColorHelper.GetCurrentModuleHeaderColor();
        }

        private void PopupContent_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            if (contentRoot != null)
            {
                TransformGroup tg = this.contentRoot.RenderTransform as TransformGroup;
                // This relies on the template's RenderTransform being a six-member TransformGroup
                // with a TranslateTransform at index 5. Any other shape leaves the position
                // untouched, and a RenderTransform that is not a TransformGroup makes tg null.
                if (tg.Children.Count == 6) //this is a really bad way of getting this but for some reaosn OnApplyTemplate messes up the transform (probably better to use a ScaleTransform whenever we are resizing instead of changing the height and width
                {
                    TranslateTransform transform = tg.Children[5] as TranslateTransform;
                    // Resetting the translation to zero re-centres the dialog whenever its content
                    // changes size.
                    transform.X = 0;
                    transform.Y = 0;
                }
            }            
        }

        public DialogButtons DialogButtons
        {
            get { return (DialogButtons)GetValue(DialogButtonsProperty); }
            set { SetValue(DialogButtonsProperty, value); }
        }

        public bool AutoDismissOnButtonClick
        {
            get { return (bool)GetValue(AutoDismissOnButtonClickProperty); }
            set { SetValue(AutoDismissOnButtonClickProperty, value); }
        }

        protected virtual void SetCurrentButtons()
        {
            if (buttonStackPanel != null)
            {
                // Clearing first makes it safe to call again when DialogButtons changes. The
                // buttons are cached fields, so they are re-added rather than rebuilt.
                buttonStackPanel.Children.Clear();

                switch (this.DialogButtons)
                {
                    case DialogButtons.None:
                        break;
                    case DialogButtons.OK:
                        AddOKButton();
                        break;
                    case DialogButtons.YesNo:
                        AddYesButton();
                        AddNoButton();
                        break;
                    case DialogButtons.OKCancel:
                        AddOKButton();
                        AddCancelButton();
                        break;
                    case DialogButtons.YesNoCancel:
                        AddYesButton();
                        AddNoButton();
                        AddCancelButton();
                        break;
                    case DialogButtons.SaveClose:
                        AddSaveButton();
                        AddCloseButton();
                        break;
                    case DialogButtons.SaveCancel:
                        AddSaveButton();
                        AddCancelButton();
                        break;
                    default:
                        // Any value outside the known sets fails loudly instead of showing an
                        // empty button bar.
                        throw new ArgumentOutOfRangeException("DialogButtons");
                }
            }
        }

        /// <summary>
        /// This hides ChildWindow.Close with "new", so it only runs when called through a
        /// PopupDialog reference. It closes by setting DialogResult to false, which does not change
        /// WasCanceled or ButtonResult.
        /// </summary>
        public new void Close()
        {
            base.DialogResult = false;
        }
        #endregion

        #region Adding Default Buttons

        private void AddOKButton()
        {
            // The button and its handler are built once. Later calls only re-add the same
            // instance, so the Click handler is never attached twice.
            if (this.okButton == null)
            {
                this.okButton = new StandardButton();
                this.okButton.ColorTheme = UserContext.ColorTheme;
                this.okButton.Content = CommonStrings.Ok;
                this.okButton.Width = 50;
                this.okButton.Click += (sender, args) =>
                {
                    this.wasCanceled = false;
                    // OK, Yes and Save report true; No, Close, Cancel and the exit buttons report
                    // false. Only Cancel and the exit buttons also set wasCanceled.
                    this.buttonResult = true;
                    if (this.AutoDismissOnButtonClick)
                    {
                        // Setting DialogResult closes the ChildWindow. The event below is still
                        // raised afterwards, so handlers can read ButtonResult once the dialog is
                        // already closing.
                        this.DialogResult = true;
                    }
                    this.OnDialogButtonClicked(new EventArgs());
                };
            }

            buttonStackPanel.Children.Add(this.okButton);
        }

        private void AddCancelButton()
        {
            if (this.cancelButton == null)
            {
                this.cancelButton = new StandardButton();
                this.cancelButton.ColorTheme = UserContext.ColorTheme;
                this.cancelButton.Content = CommonStrings.Cancel;
                this.cancelButton.Width = 50;
                this.cancelButton.Click += (sender, args) =>
                {
                    this.wasCanceled = true;
                    this.buttonResult = false;
                    if (this.AutoDismissOnButtonClick)
                    {
                        this.DialogResult = false;
                    }
                    this.OnDialogButtonClicked(new EventArgs());
                };
            }

            buttonStackPanel.Children.Add(this.cancelButton);
        }

        private void AddYesButton()
        {
            if (this.yesButton == null)
            {
                this.yesButton = new StandardButton();
                this.yesButton.ColorTheme = UserContext.ColorTheme;
                this.yesButton.Content = CommonStrings.Yes;
                this.yesButton.Width = 50;
                this.yesButton.Click += (sender, args) =>
                {
                    this.wasCanceled = false;
                    this.buttonResult = true;
                    if (this.AutoDismissOnButtonClick)
                    {
                        this.DialogResult = true;
                    }
                    this.OnDialogButtonClicked(new EventArgs());
                };
            }

            buttonStackPanel.Children.Add(this.yesButton);
        }

        private void AddNoButton()
        {
            if (this.noButton == null)
            {
                this.noButton = new StandardButton();
                this.noButton.ColorTheme = UserContext.ColorTheme;
                this.noButton.Content = CommonStrings.No;
                this.noButton.Width = 50;
                this.noButton.Click += (sender, args) =>
                {
                    this.wasCanceled = false;
                    this.buttonResult = false;
                    if (this.AutoDismissOnButtonClick)
                    {
                        this.DialogResult = false;
                    }
                    this.OnDialogButtonClicked(new EventArgs());
                };
            }

            buttonStackPanel.Children.Add(this.noButton);
        }

        private void AddCloseButton()
        {
            if (this.closeButton == null)
            {
                this.closeButton = new StandardButton();
                this.closeButton.ColorTheme = UserContext.ColorTheme;
                this.closeButton.Content = CommonStrings.Close;
                this.closeButton.Width = 50;
                this.closeButton.Click += (sender, args) =>
                {
                    this.wasCanceled = false;
                    this.buttonResult = false;
                    if (this.AutoDismissOnButtonClick)
                    {
                        this.DialogResult = false;
                    }
                    this.OnDialogButtonClicked(new EventArgs());
                };
            }

            buttonStackPanel.Children.Add(this.closeButton);
        }

        private void AddSaveButton()
        {
            if (this.saveButton == null)
            {
                this.saveButton = new StandardButton();
                this.saveButton.ColorTheme = UserContext.ColorTheme;
                this.saveButton.Content = CommonStrings.Save;
                this.saveButton.Width = 50;
                this.saveButton.Click += (sender, args) =>
                {
                    this.wasCanceled = false;
                    this.buttonResult = true;
                    if (this.AutoDismissOnButtonClick)
                    {
                        this.DialogResult = true;
                    }
                    this.OnDialogButtonClicked(new EventArgs());
                };
            }

            buttonStackPanel.Children.Add(this.saveButton);
        }

        #endregion
        #region Properties and Events
        /// <summary>
        /// Returns whether the most recent button on the dialog box that was clicked
        /// was a "Yes/Ok/Save button" (true), or a "No/Cancel/Close" button (false).
        /// </summary>
        /// <value>True if Yes/Ok/Save; false if No/Cancel/Close.</value>
        public bool ButtonResult
        {
            get { return buttonResult; }
        }

        /// <summary>
        /// Returns true if the dialog box was closed from the Cancel button or the X button.
        /// </summary>
        /// <value>True if cancel was the last button clicked or the X was clicked; false otherwise</value>
        public bool WasCanceled
        {
            get { return wasCanceled; }
        }

        public bool IsMovable { get; set; }

        /// <summary>
        /// Fires when a button on the dialog box is clicked.
        /// </summary>
        public event EventHandler DialogButtonClicked;

        /// <summary>
        /// Fires the DialogButtonClicked event.
        /// </summary>
        /// <param name="e"></param>
        protected virtual void OnDialogButtonClicked(EventArgs e)
        {
            // The null check avoids an exception when no one has subscribed.
            if (DialogButtonClicked != null)
            {
                DialogButtonClicked(this, e);
            }
        }
        #endregion

        void ExitButton_Click(object sender, RoutedEventArgs e)
        {
            this.wasCanceled = true;
            this.buttonResult = false;
            if (this.AutoDismissOnButtonClick)
            {
                this.DialogResult = false;
            }
            this.OnDialogButtonClicked(new EventArgs());
        }

        void Chrome_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            isLeftMouseOnChrome = false;
        }

        void Chrome_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            isLeftMouseOnChrome = true;
        }

        void Chrome_MouseMove(object sender, MouseEventArgs e)
        {
            if (this.popupContent != null && this.isLeftMouseOnChrome)
            {
                // The first drag move after a button press removes the re-centring handler, so a
                // later content resize no longer snaps a moved dialog back. All chrome handlers
                // are removed too, leaving dragging to the base window from then on.
                this.popupContent.SizeChanged -= PopupContent_SizeChanged;
                chrome.MouseLeftButtonDown -= Chrome_MouseLeftButtonDown;
                chrome.MouseLeftButtonUp -= Chrome_MouseLeftButtonUp;
                chrome.MouseMove -= Chrome_MouseMove;
            }
        }
    }
}
