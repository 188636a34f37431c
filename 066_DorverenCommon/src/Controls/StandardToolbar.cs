/*
 * Hosts a row of button controls inside a themed border: OnApplyTemplate finds the template's
 * Border named ToolbarBorder, puts ButtonDockPanel into it and paints it. Buttons come from the
 * ToolbarButtons collection. Edits to the collection created in the constructor, or assigning a
 * new collection, rebuild the panel's children. Each rebuild pushes the current
 * UserContext.ColorTheme onto buttons that expose a ColorTheme property. The border gradient
 * follows ToolbarColor, but nothing is painted until the template has been applied.
 */
using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Controls;

using Dorveren.Common.Controls.Helpers;

namespace Dorveren.Common.Controls
{
    public class StandardToolbar : Control
    {
        public DockPanel ButtonDockPanel;

        /// <summary>
        /// Null until OnApplyTemplate runs; SetToolbarColor treats null as nothing to paint yet.
        /// </summary>
        private Border toolbarBorder;
        
        public static readonly DependencyProperty ToolbarButtonsProperty = DependencyProperty.Register("ToolbarButtons", typeof(ObservableCollection<Control>), typeof(StandardToolbar), new PropertyMetadata(new ObservableCollection<Control>(), new PropertyChangedCallback(OnToolbarButtonsChanged)));

        public static readonly DependencyProperty ToolbarColorProperty = DependencyProperty.Register("ToolbarColor", typeof(ColorThemes), typeof(StandardToolbar), new PropertyMetadata(ColorThemes.Blue, new PropertyChangedCallback(OnToolBarColorChanged)));
        
        public StandardToolbar()
        {
            DefaultStyleKey = typeof(StandardToolbar);
            this.ButtonDockPanel = new DockPanel();
            // Keeps the last docked button at its natural size instead of stretching it over the
            // remaining space.
            this.ButtonDockPanel.LastChildFill = false;

            // Replaces the default instance shared through the metadata with one per toolbar, and
            // raises OnToolbarButtonsChanged. Only this collection gets the CollectionChanged
            // handler below. A collection assigned later is laid out when it is assigned, but not
            // after later edits.
            this.ToolbarButtons = new ObservableCollection<Control>();
            this.ToolbarButtons.CollectionChanged += new System.Collections.Specialized.NotifyCollectionChangedEventHandler(ToolbarButtons_CollectionChanged);
        }

        public void UpdateColor()
        {
            // Setting ToolbarColor raises OnToolBarColorChanged only when the value differs, so
            // the next line paints explicitly. The buttons are then re-added so they pick up the
            // theme too.
            this.ToolbarColor = UserContext.ColorTheme;
            this.SetToolbarColor(this.toolbarBorder, this.ToolbarColor);
            AddToolBarButtons();
        }

        void ToolbarButtons_CollectionChanged(object sender, System.Collections.Specialized.NotifyCollectionChangedEventArgs e)
        {
            AddToolBarButtons();
        }

        /// <summary>
        /// Gets or sets the toolbar buttons.
        /// </summary>
        /// <value>The toolbar buttons.</value>
        public ObservableCollection<Control> ToolbarButtons
        {
            get { return this.GetValue(ToolbarButtonsProperty) as ObservableCollection<Control>; }
            set { this.SetValue(ToolbarButtonsProperty, value); }
        }

        private static void OnToolbarButtonsChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var toolbar = (StandardToolbar)d;
            toolbar.AddToolBarButtons();
        }

        /// <summary>
        /// Gets or sets the toolbar color theme.
        /// </summary>
        /// <value>The toolbar color theme.</value>
        public ColorThemes ToolbarColor
        {
            get { return (ColorThemes)GetValue(ToolbarColorProperty); }
            set { this.SetValue(ToolbarColorProperty, value); }
        }

        private static void OnToolBarColorChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            (d as StandardToolbar).SetToolbarColor((d as StandardToolbar).toolbarBorder, (ColorThemes)e.NewValue);
        }

        private void SetToolbarColor(Border toolbarBorder, ColorThemes toolbarColor)
        {
            // Before OnApplyTemplate the border is null, so a color change is ignored here;
            // OnApplyTemplate applies the current theme later through UpdateColor.
            if (toolbarBorder == null)
            {
                return;
            }

            switch (toolbarColor)
            {
                case ColorThemes.Silver:
                    toolbarBorder.Background = ColorHelper.GetLinearGradientBrush("#FFb8b8b8", "#FF777777");
                    break;
                case ColorThemes.Blue:
                    toolbarBorder.Background = ColorHelper.GetLinearGradientBrush("#FFc3cce3", "#FF6a7fb8");
                    break;
                case ColorThemes.Yellow:
                    toolbarBorder.Background = ColorHelper.GetLinearGradientBrush("#FFffefa3", "#FFffcc33");
                    break;
                case ColorThemes.Turquoise:
                    toolbarBorder.Background = ColorHelper.GetLinearGradientBrush("#ffabcccc", "#ff56949e");
                    break;
                case ColorThemes.Green:
                    toolbarBorder.Background = ColorHelper.GetLinearGradientBrush("#FFcedd6f", "#FF91b228");
                    break;
                case ColorThemes.Brown:
                    toolbarBorder.Background = ColorHelper.GetLinearGradientBrush("#FFe2d37f", "#FFba8b08");
                    break;
                case ColorThemes.Orange:
                    toolbarBorder.Background = ColorHelper.GetLinearGradientBrush("#FFffeebb", "#FFdb843c");
                    break;
                case ColorThemes.Rose:
                    toolbarBorder.Background = ColorHelper.GetLinearGradientBrush("#FFcccccc", "#FF696969");
                    break;
                case ColorThemes.Red:
                    toolbarBorder.Background = ColorHelper.GetLinearGradientBrush("#FFb3b39d", "#FF8f8f75");
                    break;
                case ColorThemes.Purple:
                    toolbarBorder.Background = ColorHelper.GetLinearGradientBrush("#FFb9aecb", "#FF8877ac");
                    break;
                // Values without their own case get the same gradient as Turquoise.
                default:
                    toolbarBorder.Background = ColorHelper.GetLinearGradientBrush("#ffabcccc", "#ff56949e");
                    break;
            }
            
        }

        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();
            // The template must supply a Border named ToolbarBorder. It is stored before
            // UpdateColor runs so the gradient has a target.
            this.toolbarBorder = this.GetTemplateChild("ToolbarBorder") as Border;
            this.toolbarBorder.Child = this.ButtonDockPanel;
            this.UpdateColor();
        }

        public void AddToolBarButtons()
        {
            if (this.ButtonDockPanel != null)
            {
                // An empty collection leaves the panel's current children in place. Otherwise the
                // panel is cleared and refilled in collection order, so repeated calls do not
                // duplicate buttons.
                if (this.ToolbarButtons.Count > 0)
                {
                    this.ButtonDockPanel.Children.Clear();
                }

                foreach (Control b in this.ToolbarButtons)
                {
                    // Reflection lets any control with a public ColorTheme property follow the
                    // user's theme; controls without one are added unchanged.
                    var colorThemeProperty = b.GetType().GetProperty("ColorTheme");
                    if (colorThemeProperty != null)
                        colorThemeProperty.SetValue(b, UserContext.ColorTheme, null);
                    this.ButtonDockPanel.Children.Add(b);
                }
            }
        }
    }
}
