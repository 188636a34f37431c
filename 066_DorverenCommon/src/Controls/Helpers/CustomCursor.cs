/*
 * Shows an image that can be moved to any point on a Canvas, using a control whose ControlTemplate
 * is parsed from an inline XAML string. The constructor stores the image resource before calling
 * ApplyTemplate, because OnApplyTemplate at once loads that resource into the template's Image;
 * MoveTo then sets that Image's Canvas position. The control starts collapsed, with no system
 * cursor and no hit testing, so it does not intercept input beneath it.
 */
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Markup;

namespace Dorveren.Common.Controls.Helpers
{
    public class CustomCursor : Control
    {
        private const string CursorTemplate = "<ControlTemplate xmlns=\"http://schemas.microsoft.com/winfx/2006/xaml/presentation\" xmlns:x=\"http://schemas.microsoft.com/winfx/2006/xaml\"><Canvas><Image x:Name=\"MyCursor\"></Image></Canvas></ControlTemplate>";
        private Image cursorImage;
        private string cursorResource;

        public CustomCursor(string resource)
            : base()
        {
            this.Visibility = System.Windows.Visibility.Collapsed;
            this.Cursor = System.Windows.Input.Cursors.None;
            this.IsHitTestVisible = false;
            this.cursorResource = resource;
            this.Template = (ControlTemplate)(XamlReader.Parse(CursorTemplate));
            this.ApplyTemplate();
        }

        public override void OnApplyTemplate()
        {
            this.cursorImage = (Image)GetTemplateChild("MyCursor");
            ImageSourceConverter imgConverter = new ImageSourceConverter();
            this.cursorImage.Source = (ImageSource)imgConverter.ConvertFromString(this.cursorResource);
        }

        public void MoveTo(System.Windows.Point pt)
        {
            this.cursorImage.SetValue(Canvas.LeftProperty, pt.X);
            this.cursorImage.SetValue(Canvas.TopProperty, pt.Y);
        }
    }
}
