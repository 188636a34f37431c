/*
 * Provides a templated content container with a title bar, a toolbar and a page message area,
 * whose visibility, buttons and close behavior are set through dependency properties.
 * OnApplyTemplate looks up the named template parts, builds the close command, sizes the toolbar
 * and content margins, and applies theme colors. Until it runs, the toolbar, message stack and
 * header fields are null, and the methods that use them do nothing. Buttons added to
 * ToolbarButtons are pushed to the StandardToolbar part, and queued PageLevelMessage objects are
 * moved into the message stack when PageMessageVisibility turns Visible.
 */
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Controls.Primitives;
using System.Collections.ObjectModel;
using System.Collections.Specialized;

namespace Dorveren.Common.Controls
{
    public class ModuleContainer : ContentControl
    {
        #region Fields

        /// <summary>
        /// The default collection in the metadata is one instance shared by every container, which
        /// is why the constructor assigns each container its own collection.
        /// </summary>
        public static readonly DependencyProperty ToolbarButtonsProperty = DependencyProperty.Register("ToolbarButtons", typeof(ObservableCollection<Control>), typeof(ModuleContainer), new PropertyMetadata(new ObservableCollection<Control>()));
        public static readonly DependencyProperty TitleProperty = DependencyProperty.Register("Title", typeof(string), typeof(ModuleContainer), new PropertyMetadata(string.Empty));
        /// <summary>
        /// Registered as object with an empty-string default, so an unset RecordID reads as ""
        /// rather than null.
        /// </summary>
        public static readonly DependencyProperty RecordIDProperty = DependencyProperty.Register("RecordID", typeof(object), typeof(ModuleContainer), new PropertyMetadata(string.Empty));
        public static readonly DependencyProperty ModuleToolBarVisibilityProperty = DependencyProperty.Register("ModuleToolBarVisibility", typeof(Visibility), typeof(ModuleContainer), new PropertyMetadata(Visibility.Visible));
        public static readonly DependencyProperty RecordNavigationVisibilityProperty = DependencyProperty.Register("RecordNavigationVisibility", typeof(Visibility), typeof(ModuleContainer), new PropertyMetadata(Visibility.Visible));
        public static readonly DependencyProperty SettingsButtonVisibilityProperty = DependencyProperty.Register("SettingsButtonVisibility", typeof(Visibility), typeof(ModuleContainer), new PropertyMetadata(Visibility.Visible));
        public static readonly DependencyProperty CloseButtonVisibilityProperty = DependencyProperty.Register("CloseButtonVisibility", typeof(Visibility), typeof(ModuleContainer), new PropertyMetadata(Visibility.Visible));
        public static readonly DependencyProperty TitleBarVisibilityProperty = DependencyProperty.Register("TitleBarVisibility", typeof(Visibility), typeof(ModuleContainer), new PropertyMetadata(Visibility.Visible));
        /// <summary>
        /// No metadata is given, so CloseCommand stays null until OnApplyTemplate creates it.
        /// </summary>
        public static readonly DependencyProperty CloseCommandProperty = DependencyProperty.Register("CloseCommand", typeof(Commanding.ActionCommand), typeof(ModuleContainer), null);
        public static readonly DependencyProperty CanCloseProperty = DependencyProperty.Register("CanClose", typeof(bool), typeof(ModuleContainer), new PropertyMetadata(true));
        /// <summary>
        /// Each container is given its own list in the constructor, so containers do not share
        /// messages.
        /// </summary>
        public static readonly DependencyProperty PageLevelMessageCollectionsProperty = DependencyProperty.Register("PageLevelMessageCollection", typeof(List<PageLevelMessage>), typeof(ModuleContainer), new PropertyMetadata(new List<PageLevelMessage>()));
        /// <summary>
        /// This is the only property here with a change callback; changing it to Visible triggers
        /// ShowMessages.
        /// </summary>
        public static readonly DependencyProperty PageMessageVisibilityProperty = DependencyProperty.Register("PageMessageVisibility", typeof(Visibility), typeof(ModuleContainer), new PropertyMetadata(Visibility.Collapsed, OnPageMessageVisibilityChanged));

        /// <summary>
        /// OnApplyTemplate caches these three template parts; each stays null when the template
        /// lacks it or has not been applied.
        /// </summary>
        private StandardToolbar toolbar;
        private StackPanel pageMessageStack;
        private Border moduleHeader;
        
        #endregion Fields

        #region Constructor

        public ModuleContainer()
        {
            this.DefaultStyleKey = typeof(ModuleContainer);
            // A fresh collection here replaces the shared metadata default, and the
            // CollectionChanged handler below is attached to this instance.
            this.ToolbarButtons = new ObservableCollection<Control>();
            this.PageLevelMessageCollection = new List<PageLevelMessage>();
            ToolbarButtons.CollectionChanged += new System.Collections.Specialized.NotifyCollectionChangedEventHandler(ToolbarButtons_CollectionChanged);
        }

        /// <summary>
        /// Hands the whole collection to the toolbar and asks it to rebuild its buttons on every
        /// add, remove or reset; changes made before the template is applied are not forwarded,
        /// because toolbar is still null then.
        /// </summary>
        void ToolbarButtons_CollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            ObservableCollection<Control> controls = (sender as ObservableCollection<Control>);

            if (this.toolbar != null)
            {
                this.toolbar.ToolbarButtons = controls;
                toolbar.AddToolBarButtons();
            }
        }
        #endregion Constructor

        #region Overrides

        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();

            // The command is given a predicate that returns CanClose, so CanClose decides whether
            // closing is allowed.
            this.CloseCommand = new Commanding.ActionCommand(Close, () => { return this.CanClose; });

            this.toolbar = this.GetTemplateChild("moduleToolbar") as StandardToolbar;
            this.pageMessageStack = this.GetTemplateChild("pageMessageStack") as StackPanel;
            this.moduleHeader = GetTemplateChild("moduleHeader") as Border;
            // UpdateColor uses the toolbar and moduleHeader fields set just above, so it must run
            // after the lookups.
            this.HideShowToolBar();
            this.UpdateColor();
        }

        /// <summary>
        /// Can be called again to reapply UserContext.ColorTheme and the module header color;
        /// before the template supplies a toolbar, it returns without doing anything.
        /// </summary>
        public void UpdateColor()
        {
            if (toolbar != null)
            {
                toolbar.ToolbarColor = UserContext.ColorTheme;
                toolbar.UpdateColor();
                moduleHeader.Background = Helpers.ColorHelper.GetCurrentModuleHeaderColor();
            }
        }

        /// <summary>
        /// Runs only from OnApplyTemplate, so the layout reflects the visibility values present at
        /// that moment; content sits 27 units down for the title bar, plus 39 for a visible
        /// toolbar, giving the top margin of 66.
        /// </summary>
        private void HideShowToolBar()
        {
            ContentPresenter moduleContent = this.GetTemplateChild("moduleContent") as ContentPresenter;
            StandardToolbar moduleToolBar = (StandardToolbar)GetTemplateChild("moduleToolbar");

            if (moduleContent == null || moduleToolBar == null)
                return;

            if (this.ModuleToolBarVisibility == Visibility.Collapsed)
            {
                moduleToolBar.Height = 0;
                moduleContent.Margin = new Thickness(0, 27, 0, 0);
            }
            else
            {
                moduleToolBar.Height = 39;
                moduleContent.Margin = new Thickness(0, 66, 0, 0);
            }

            // With the title bar collapsed, the content gets a uniform margin of 1, but if the
            // toolbar is still visible the next branch overrides that with a top margin of 27 and
            // a zero toolbar margin.
            if (this.TitleBarVisibility == Visibility.Collapsed)
            {
                moduleContent.Margin = new Thickness(1);
            }
            //Added to deal with the Approve page - which has a blank nav/title bar
            if (this.TitleBarVisibility == Visibility.Collapsed && this.ModuleToolBarVisibility == Visibility.Visible)
            {
                moduleContent.Margin = new Thickness(0, 27, 0, 0);
                moduleToolBar.Margin = new Thickness(0, 0, 0, 0);
            }

        }

        protected override void OnMouseLeftButtonDown(MouseButtonEventArgs e)
        {
            base.OnMouseLeftButtonDown(e);
            // Taking focus on either mouse button press moves keyboard focus to the container
            // whenever a click reaches it.
            this.Focus();
        }

        protected override void OnMouseRightButtonDown(MouseButtonEventArgs e)
        {
            base.OnMouseRightButtonDown(e);
            this.Focus();
        }

        #endregion Overrides

        #region Properties

        public string Title
        {
            get { return (string)GetValue(TitleProperty); }
            set { SetValue(TitleProperty, value); }
        }

        public object RecordID
        {
            get { return GetValue(RecordIDProperty); }
            set { SetValue(RecordIDProperty, value); }
        }

        public Visibility ModuleToolBarVisibility
        {
            get { return (Visibility)GetValue(ModuleToolBarVisibilityProperty); }
            set { SetValue(ModuleToolBarVisibilityProperty, value); }
        }

        public Visibility RecordNavigationVisibility
        {
            get { return (Visibility)GetValue(RecordNavigationVisibilityProperty); }
            set { SetValue(RecordNavigationVisibilityProperty, value); }
        }

        public Visibility SettingsButtonVisibility
        {
            get { return (Visibility)GetValue(SettingsButtonVisibilityProperty); }
            set { SetValue(SettingsButtonVisibilityProperty, value); }
        }

        public Visibility CloseButtonVisibility
        {
            get { return (Visibility)GetValue(CloseButtonVisibilityProperty); }
            set { SetValue(CloseButtonVisibilityProperty, value); }
        }

        public Visibility TitleBarVisibility
        {
            get { return (Visibility)GetValue(TitleBarVisibilityProperty); }
            set { SetValue(TitleBarVisibilityProperty, value); }
        }

        public Commanding.ActionCommand CloseCommand
        {
            get { return (Commanding.ActionCommand)GetValue(CloseCommandProperty); }
            set { SetValue(CloseCommandProperty, value); }
        }
        /// <summary>
        /// Only collapses the container rather than removing it, so it can be shown again by
        /// resetting Visibility; it then calls SharepointExtensions.ClearShortCutContext.
        /// </summary>
        public void Close()
        {
            this.Visibility = System.Windows.Visibility.Collapsed;
            SharepointExtensions.ClearShortCutContext();
        }

        public bool CanClose
        {
            get { return (bool)GetValue(CanCloseProperty); }
            set { SetValue(CanCloseProperty, value); }
        }

        public ObservableCollection<Control> ToolbarButtons
        {
            get { return GetValue(ToolbarButtonsProperty) as ObservableCollection<Control>; }
            set { SetValue(ToolbarButtonsProperty, value); }
        }

        public List<PageLevelMessage> PageLevelMessageCollection
        {
            get { return GetValue(PageLevelMessageCollectionsProperty) as List<PageLevelMessage>; }
            set { SetValue(PageLevelMessageCollectionsProperty, value); }
        }

        public Visibility PageMessageVisibility
        {
            get { return (Visibility)GetValue(PageMessageVisibilityProperty); }
            set { SetValue(PageMessageVisibilityProperty, value); }
        }

        /// <summary>
        /// Collapsing the property neither hides nor clears the message stack, and the callback
        /// fires only when the value actually changes, so a second batch of messages needs the
        /// property set to another value and back to Visible.
        /// </summary>
        private static void OnPageMessageVisibilityChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            ModuleContainer module = (ModuleContainer)sender;
            Visibility visibility = (Visibility)e.NewValue;

            if (visibility == Visibility.Visible)
            {
                //Show Page Level Messages
                module.ShowMessages();
            }
        }

        /// <summary>
        /// Moves each queued message into the stack, then clears the list so the same messages are
        /// not added twice; if the template has not been applied, the messages stay queued.
        /// </summary>
        public void ShowMessages()
        {
            if (this.pageMessageStack != null)
            {
                foreach (var message in PageLevelMessageCollection)
                {
                    this.pageMessageStack.Children.Add(message);
                }

                this.pageMessageStack.Visibility = Visibility.Visible;
                // Clearing after the loop rather than inside it avoids modifying the list while it
                // is being enumerated.
                PageLevelMessageCollection.Clear();
            }
        }

        #endregion Properties
    }
}
