/*
 * Shows a modal ChildWindow whose buttons, icon and content tint depend on a DialogType. A caller
 * passes the title, messages and type to Show, which stores the type and opens the window. When
 * the template is applied, OnApplyTemplate collapses the drag chrome if IsMovable is false, builds
 * the button row through GenerateLayout, wires the template's exit buttons and recolors the header
 * borders. Buttons are created once per instance, placed into the template's ButtonsGrid, and each
 * one closes the window by setting DialogResult. WasCanceled tells a cancel apart from an ordinary
 * negative answer.
 */
namespace Dorveren.Common.Controls
{
	#region using directives

    using System;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Media;
    using System.ComponentModel;

    using Dorveren.Common.Controls.Resources;
    using Dorveren.Common.Controls.Helpers;

	#endregion

	/// <summary>
	/// Hides the control from design-time tool surfaces.
	/// </summary>
	[DesignTimeVisibleAttribute(false)]
    public class DialogBox : ChildWindow
    {
		#region Constructor & Dependency Properties

        /// <summary>
        /// Backing store for ShortMessage; the constructor sets a placeholder and Show replaces it.
        /// </summary>
        public static readonly DependencyProperty ShortMessageProperty =
            DependencyProperty.Register("shortMessage", typeof(string), typeof(DialogBox), null);

        public string ShortMessage
        {
            get
            {
                return (string)GetValue(ShortMessageProperty);
            }

            set
            {
                SetValue(ShortMessageProperty, value);
            }
        }

        /// <summary>
        /// Backing store for DetailedMessage; like the short message, the constructor sets a
        /// placeholder and Show replaces it.
        /// </summary>
        public static readonly DependencyProperty DetailedMessageProperty =
            DependencyProperty.Register("DetailedMessage", typeof(string), typeof(DialogBox), null);

        public string DetailedMessage
        {
            get
            {
                return (string)GetValue(DetailedMessageProperty);
            }

            set
            {
                SetValue(DetailedMessageProperty, value);
            }
        }

        #endregion

        #region Fields

		/// <summary>
		/// Ok button
		/// </summary>
		private StandardButton okButton;

        /// <summary>
        /// Each button field stays null until its Create method first runs. After that the same
        /// instance is reused by every later layout.
        /// </summary>
        private StandardButton cancelButton;
        private StandardButton yesButton;
        private StandardButton noButton;
        private StandardButton closeButton;
        private StandardButton saveButton;

        /// <summary>
        /// Layout choice saved by Show, so that GenerateLayout can read it later when
        /// OnApplyTemplate runs.
        /// </summary>
        private DialogType diaType;
        #endregion

        #region Properties

        /// <summary>
        /// Read only when the template is applied, so it must be set before the window is first
        /// shown; false collapses the Chrome border.
        /// </summary>
        public bool IsMovable { get; set; }

        /// <summary>
        /// True once Cancel or a template exit button was clicked; OK, Yes, No, Close and Save do
        /// not set it, so callers can tell a cancel from a plain false DialogResult.
        /// </summary>
        public bool WasCanceled { get{ return wasCanceled; } }

        #endregion

        #region Constructor

		public DialogBox()
		{
		    // A subclass can assign DefaultStyleKey again in its own constructor, which runs after
		    // this one, to select its own template.
		    this.DefaultStyleKey = typeof(DialogBox);

			this.IsMovable = true;

            // Placeholder texts that the four-argument Show overwrites; a dialog opened through
            // the parameterless Show keeps them.
            this.Title = "Title";
            this.DetailedMessage = "Detail";
            this.ShortMessage = "Short";
		}

        #region methods

        /// <summary>
		/// Show the modal window
		/// </summary>
        public void Show(string title, string shortMessage, string detailMessage, DialogType type)
		{
		    // The type is stored before the window opens because the layout is built only later,
		    // when the template is applied.
		    this.diaType = type;
			this.Title = title;

            this.ShortMessage = shortMessage;
            this.DetailedMessage = detailMessage;

		    this.Show();
		}

        public override void OnApplyTemplate()
		{
			// A template without a Chrome part skips the collapse step.
			Border chrome = (Border)GetTemplateChild("Chrome");
			if (chrome != null && !this.IsMovable)
			{
				chrome.Visibility = Visibility.Collapsed;
			}
			// Base template handling runs first; the layout then looks up ButtonsGrid, DialogIcon,
			// ContentBrush and the text parts of the applied template.
			base.OnApplyTemplate();

            GenerateLayout(this.diaType);

            // ExitButton and ExitButton2 are both optional template parts; each one that is
            // present cancels the dialog through ExitButton_Click.
            Button exitButton = (Button)GetTemplateChild("ExitButton");

            if (exitButton != null)
            {
                exitButton.Click += this.ExitButton_Click;
            }

		    Button exitButton2 = (Button)GetTemplateChild("ExitButton2");

		    if (exitButton2 != null)
            {
                exitButton2.Click += this.ExitButton_Click;
            }

            this.UpdateColor();
		}

        /// <summary>
        /// Paints Chrome and Chrome2 with the current module header color. It expects both borders
        /// in the template, and being public it can be called again after the template is applied
        /// to refresh them.
        /// </summary>
        public void UpdateColor()
        {
            Border chrome = (Border)GetTemplateChild("Chrome");
            chrome.Background = ColorHelper.GetCurrentModuleHeaderColor();

            Border chrome2 = (Border)GetTemplateChild("Chrome2");
            chrome2.Background = ColorHelper.GetCurrentModuleHeaderColor();
        }

        /// <summary>
        /// Maps the dialog type to its buttons, its button grid and its icon handling. The five
        /// plain types hide the icon. Error, Info, Confirm and Alert show an icon and set the
        /// ContentBrush color. Any other value throws ArgumentOutOfRangeException.
        /// </summary>
        private void GenerateLayout(DialogType type)
        {
            var detailTextBox = (System.Windows.Controls.TextBox)GetTemplateChild("DetailedMessageTextBox");
            var shortTextBlock = (TextBlock)GetTemplateChild("ShortMessageTextBlock");

            GradientStop contentBrush = (GradientStop)GetTemplateChild("ContentBrush");
            
            Image icon = (Image)GetTemplateChild("DialogIcon");
            
            switch(type)
            {
                case DialogType.Ok:
                    // Buttons are created before the grid call because the grid methods add
                    // whatever the button fields hold.
                    CreateOkButton();
                    CreateOkGrid();
                    this.HideIcon(icon, shortTextBlock, detailTextBox);
                    break;
                
                case DialogType.YesNo:
                    CreateYesButton();
                    CreateNoButton();
                    CreateYesNoGrid();
                    this.HideIcon(icon, shortTextBlock, detailTextBox);
                    break;

                case DialogType.OkCancel:
                    CreateOkButton();
                    CreateCancelButton();
                    CreateOkCancelGrid();
                    this.HideIcon(icon, shortTextBlock, detailTextBox);
                    break;
                
                case DialogType.YesNoCancel:
                    CreateYesButton();
                    CreateNoButton();
                    CreateCancelButton();
                    CreateYesNoCancelGrid();
                    this.HideIcon(icon, shortTextBlock, detailTextBox);
                    break;

                case DialogType.CloseSave:
                    CreateCloseButton();
                    CreateSaveButton();
                    CreateContinueSaveGrid();
                    this.HideIcon(icon, shortTextBlock, detailTextBox);
                    break;

                // Custom Dialog Types (Predefined)
                case DialogType.Error:
                    CreateOkButton();
                    CreateOkGrid();
                    DisplayIcon(icon, "error");
                    // These four predefined types require a ContentBrush gradient stop in the
                    // template, because its Color is assigned directly; each sets a fully opaque
                    // color (alpha 255).
                    contentBrush.Color = Color.FromArgb(255, 246, 219, 204);
                    break;

                case DialogType.Info:
                    CreateCloseButton();
                    CreateCloseGrid();
                    DisplayIcon(icon, "info");
                    contentBrush.Color = Color.FromArgb(255, 195, 204, 227);
                    break;

                // Confirm reuses the Yes, No and Cancel layout, so only Cancel marks WasCanceled.
                case DialogType.Confirm:
                    CreateYesButton();
                    CreateNoButton();
                    CreateCancelButton();
                    CreateYesNoCancelGrid();
                    DisplayIcon(icon, "confirm");
                    contentBrush.Color = Color.FromArgb(255, 255, 239, 163);
                    break;

                case DialogType.Alert:
                    CreateOkButton();
                    CreateOkGrid();
                    DisplayIcon(icon, "alert");
                    contentBrush.Color = Color.FromArgb(255, 255, 235, 187);
                    break;

                default:
                    throw new ArgumentOutOfRangeException("DialogType");
            }
        }

        /// <summary>
        /// Creates the OK button on first use; later layouts reuse it. It takes its theme from
        /// UserContext, uses the shared width of 50, and on click sets DialogResult to true, which
        /// closes the ChildWindow.
        /// </summary>
        private void CreateOkButton()
        {
            if (okButton != null)
            {
                return;
            }

            this.okButton = new StandardButton();
            okButton.ColorTheme = UserContext.ColorTheme;
            this.okButton.Content = CommonStrings.Ok;
            this.okButton.Width = 50;
            this.okButton.Click += (sender, args) =>
                                       {
                                           this.DialogResult = true;
                                       };

        }

        /// <summary>
        /// Set by the Cancel button and by ExitButton_Click; read through WasCanceled.
        /// </summary>
        private bool wasCanceled = false;

        private void CreateCancelButton()
        {
            if (cancelButton != null)
            {
                return;
            }

            this.cancelButton = new StandardButton();
            cancelButton.ColorTheme = UserContext.ColorTheme;
            this.cancelButton.Content = CommonStrings.Cancel;
            this.cancelButton.Width = 50;

            // Handlers run in the order they were added, so the flag is already true when setting
            // DialogResult closes the window.
            this.cancelButton.Click += (sender, args) => { wasCanceled = true; };

            this.cancelButton.Click += (sender, args) =>
                                       {
                                           this.DialogResult = false;    
                                       };
        }

        private void CreateYesButton()
        {
            if (yesButton != null)
            {
                return;
            }

            this.yesButton = new StandardButton();
            yesButton.ColorTheme = UserContext.ColorTheme;
            this.yesButton.Content = CommonStrings.Yes;
            this.yesButton.Width = 50;

            this.yesButton.Click += (sender, args) =>
                                       {
                                           this.DialogResult = true;
                                       };
        }

        /// <summary>
        /// No closes with a false DialogResult but, unlike Cancel, leaves WasCanceled unchanged.
        /// </summary>
        private void CreateNoButton()
        {
            if (noButton != null)
            {
                return;
            }

            this.noButton = new StandardButton();
            noButton.ColorTheme = UserContext.ColorTheme;
            this.noButton.Content = CommonStrings.No;
            this.noButton.Width = 50;

            this.noButton.Click += (sender, args) =>
            {
                this.DialogResult = false;
            };
        }

        /// <summary>
        /// Close also ends the dialog with a false DialogResult and does not mark a cancel.
        /// </summary>
        private void CreateCloseButton()
        {
            if (closeButton != null)
            {
                return;
            }

            this.closeButton = new StandardButton();
            closeButton.ColorTheme = UserContext.ColorTheme;
            this.closeButton.Content = CommonStrings.Close;
            this.closeButton.Width = 50;

            this.closeButton.Click += (sender, args) =>
            {
                this.DialogResult = false;
            };
        }

        /// <summary>
        /// Save ends the dialog with a true DialogResult, the positive counterpart to Close.
        /// </summary>
        private void CreateSaveButton()
        {
            if (saveButton != null)
            {
                return;
            }

            this.saveButton = new StandardButton();
            saveButton.ColorTheme = UserContext.ColorTheme;
            this.saveButton.Content = CommonStrings.Save;
            this.saveButton.Width = 50;

            this.saveButton.Click += (sender, args) =>
            {
                this.DialogResult = true;
            };
        }

        /// <summary>
        /// Each grid builder looks up ButtonsGrid, clears it, adds one equal column per button and
        /// places the buttons left to right. Without a ButtonsGrid part, no buttons are shown.
        /// </summary>
        private void CreateOkGrid()
        {
            var bg = (Grid)GetTemplateChild("ButtonsGrid");

            if (bg != null)
            {
                // Clearing first keeps a repeated layout, such as a second OnApplyTemplate, from
                // stacking extra columns or buttons.
                ResetAndClearGrid(bg);

                AddColumnDefinitionsToGrid(bg, 1);
                AddButtonToGrid(bg, this.okButton, 0);

            }
        }

        private void CreateOkCancelGrid()
        {
            var bg = (Grid)GetTemplateChild("ButtonsGrid");

            if (bg != null)
            {
                ResetAndClearGrid(bg);

                AddColumnDefinitionsToGrid(bg, 2);

                AddButtonToGrid(bg, this.okButton, 0);
                AddButtonToGrid(bg, this.cancelButton, 1);

            }
        }

        private void CreateYesNoGrid()
        {
            var bg = (Grid)GetTemplateChild("ButtonsGrid");

            if (bg != null)
            {
                ResetAndClearGrid(bg);

                AddColumnDefinitionsToGrid(bg, 2);

                AddButtonToGrid(bg, this.yesButton, 0);
                AddButtonToGrid(bg, this.noButton, 1);

            }
        }

        private void CreateYesNoCancelGrid()
        {
            var bg = (Grid)GetTemplateChild("ButtonsGrid");

            if (bg != null)
            {
                ResetAndClearGrid(bg);

                AddColumnDefinitionsToGrid(bg, 3);

                AddButtonToGrid(bg, this.yesButton, 0);
                AddButtonToGrid(bg, this.noButton, 1);
                AddButtonToGrid(bg, this.cancelButton, 2);
            }
        }

        /// <summary>
        /// Close goes in column 0 and Save in column 1.
        /// </summary>
        private void CreateContinueSaveGrid()
        {
            var bg = (Grid)GetTemplateChild("ButtonsGrid");

            if (bg != null)
            {
                ResetAndClearGrid(bg);

                AddColumnDefinitionsToGrid(bg, 2);

                AddButtonToGrid(bg, this.closeButton, 0);
                AddButtonToGrid(bg, this.saveButton, 1);
            }
        }

        private void CreateCloseGrid()
        {
            var bg = (Grid)GetTemplateChild("ButtonsGrid");

            if (bg != null)
            {
                ResetAndClearGrid(bg);

                AddColumnDefinitionsToGrid(bg, 1);
                AddButtonToGrid(bg, this.closeButton, 0);
            }
        }

        private static void ResetAndClearGrid(Grid grid)
        {
            grid.Children.Clear();
            grid.ColumnDefinitions.Clear();
        }

        /// <summary>
        /// Default ColumnDefinition widths share the grid equally; for example, 3 columns give each
        /// button a third.
        /// </summary>
        private static void AddColumnDefinitionsToGrid(Grid grid, int columns )
        {
            for (var i = 0; i < columns; i++ )
            {
                grid.ColumnDefinitions.Add(new ColumnDefinition());
            }
        }

        /// <summary>
        /// Takes any Panel, but the Grid.Column value set on the button only affects placement
        /// inside a Grid.
        /// </summary>
        private static void AddButtonToGrid(Panel grid, UIElement button, int columnIndex)
        {
            grid.Children.Add(button);
            button.SetValue( Grid.ColumnProperty, columnIndex);
        }

        /// <summary>
        /// Collapses the icon for the plain types. Only an exact DialogBox moves the text parts to
        /// fixed margins; subclasses such as SearchInputDialogBox keep the margins from their own
        /// template.
        /// </summary>
        protected void HideIcon(Image icon, TextBlock shortTextBlock, System.Windows.Controls.TextBox detailTextBox)
        {
            icon.Visibility = Visibility.Collapsed;

            if (this.GetType().Equals(typeof(DialogBox)))
            {
                shortTextBlock.Margin = new Thickness(30 , 35, 30, 5);
                detailTextBox.Margin = new Thickness(25, 5, 30, 35);
            }
        }

        /// <summary>
        /// Loads one of four resource images from the Dorveren.Common.Controls assembly by
        /// converting a component URI string to an ImageSource; any other key throws
        /// ArgumentOutOfRangeException.
        /// </summary>
        private static void DisplayIcon(Image icon, string type)
        {
            var typeConverter = new ImageSourceConverter();
            
            switch(type)
            {
                case "error":
                    icon.Source = (ImageSource) typeConverter.ConvertFromString(@"/Dorveren.Common.Controls;component/Assets/DialogBox/icn_dialog_message_error_16x16.png");
                    break;
                case "info":
                    icon.Source = (ImageSource) typeConverter.ConvertFromString(@"/Dorveren.Common.Controls;component/Assets/DialogBox/icn_dialog_message_info_16x16.png");
                    break;
                case "confirm":
                    icon.Source = (ImageSource) typeConverter.ConvertFromString(@"/Dorveren.Common.Controls;component/Assets/DialogBox/icn_dialog_message_confirm_16x16.png");
                    break;
                case "alert":
                    icon.Source = (ImageSource) typeConverter.ConvertFromString(@"/Dorveren.Common.Controls;component/Assets/DialogBox/icn_dialog_message_alert_16x16.png");
                    break;
                default:
                    throw new ArgumentOutOfRangeException("iconType");
            }
        }

		/// <summary>
		/// Treats both template exit buttons like Cancel: the flag is set before the false
		/// DialogResult closes the window.
		/// </summary>
		void ExitButton_Click(object sender, RoutedEventArgs e)
		{ 
		    this.wasCanceled = true;
		    this.DialogResult = false;
		}

        #endregion

        #endregion
    }
}
