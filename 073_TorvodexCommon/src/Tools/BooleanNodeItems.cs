/*
 * Shared boolean choice items: True and Yes wrap true, False and No wrap false, each labelled from
 * the Strings resources. Because NodeItem equality compares only the value, True == Yes and False
 * == No hold.
 */
namespace Torvodex.Common.Tools
{
    public static class BooleanNodeItems
    {
        static BooleanNodeItems()
        {
            True = new EnumNodeItem<bool>(true, Strings.ComboBoxItem_True);
            False = new EnumNodeItem<bool>(false, Strings.ComboBoxItem_False);
            Yes = new EnumNodeItem<bool>(true, Strings.ComboBoxItem_Yes);
            No = new EnumNodeItem<bool>(false, Strings.ComboBoxItem_No);
        }

        public static EnumNodeItem<bool> True { get; private set; }
        public static EnumNodeItem<bool> False { get; private set; }
        public static EnumNodeItem<bool> Yes { get; private set; }
        public static EnumNodeItem<bool> No { get; private set; }
    }
}
