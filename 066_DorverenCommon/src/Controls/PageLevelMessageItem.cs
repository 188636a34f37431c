using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Media.Animation;

namespace Dorveren.Common.Controls
{
    /// <summary>
    /// This class the lowest structural element used to specify a Page Level Message.  
    /// The intent of this class is to provide a detailed description of the error you are describing.
    /// The message can have a title and a message.  Since most of our errors rely on a generic template,
    /// the title property should rarely be modified.
    /// <example>
    /// In the following examples, either option is correct:
    /// 1. Create an instance of the PageLevelMessageItem object and set its title.  Set the ErrorMessage to the default text
    /// (recommended format, but not required):
    /// PageLevelMessageItem item = new PageLevelMessageItem();
    /// item.MessageTitle = "This is the Error Title";
    /// item.MessageText = "This is the Error Message";
    /// 
    /// 2. Create an instance of the PageLevelMessageItem object with the overloaded constructor:
    /// PageLevelMessageItem item = new PageLevelMessageItem("This is the Error Title", "This is the Error Message");
    /// 
    /// Then simply add it to the PageLevelMessageItems collection
    /// PageLevelMessage pageMessage = new PageLevelMessage(MessageType.Error);
    /// pageMessage.PageLevelMessageItems.Add(item);
    /// 
    /// </example>
    /// </summary>
    public class PageLevelMessageItem : Control
    {
        /// <summary>
        /// Both properties default to null through metadata, but each constructor overwrites them,
        /// so a new item never starts null unless null is passed in.
        /// </summary>
        public static readonly DependencyProperty MessageTitleProperty = DependencyProperty.Register("MessageTitle", typeof(string), typeof(PageLevelMessageItem), new PropertyMetadata(null));
        public static readonly DependencyProperty MessageTextProperty = DependencyProperty.Register("MessageText", typeof(string), typeof(PageLevelMessageItem), new PropertyMetadata(null));

        public string MessageTitle
        {
            get { return (string)GetValue(MessageTitleProperty); }
            set { SetValue(MessageTitleProperty, value); }
        }

        public string MessageText
        {
            get { return (string)GetValue(MessageTextProperty); }
            set { SetValue(MessageTextProperty, value); }
        }

        /// <summary>
        /// Supplies placeholder text so an item made without arguments still renders a title and a
        /// body.
        /// </summary>
        public PageLevelMessageItem()
        {
            MessageTitle = "An error has occurred.";
            MessageText = "This is only a test error message. No real error has occurred."; 
        }

        /// <summary>
        /// Values are stored exactly as given. Null or empty strings are not checked and show as
        /// blank text.
        /// </summary>
        public PageLevelMessageItem(string title, string text)
        {
            MessageTitle = title;
            MessageText = text;
        }

        /// <summary>
        /// Adds nothing beyond the base call; the look comes entirely from the item's default
        /// template.
        /// </summary>
        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();
        }        
    }
}
