using Torvodex.List.Executor.ListObjectModel;
using Torvodex.ListControls;
using Torvodex.Olap.ObjectModel;

namespace Torvodex.Reporting.Controls
{
    /// <summary>
    /// A step of a structure selection as an entry of the selection list: its caption (the member's,
    /// level's or range's) with the icon of its kind; the node's UserData is the selection itself.
    /// </summary>
    public class MembersSelectionItem : TreeItem
    {
        public MembersSelectionItem(Selection selection, ILevels levels)
            : base(new TreeItemData { Text = TextOf(selection), Icon = IconOf(selection), UserData = selection })
        {
            Levels = levels;
        }

        /// <summary>The levels of the hierarchy the selection was made on (null for other lists).</summary>
        public ILevels Levels { get; private set; }

        private static string CaptionOf(TypedString name)
        {
            return name == null ? string.Empty : (string.IsNullOrEmpty(name.Caption) ? name.Value : name.Caption);
        }

        private static string TextOf(Selection selection)
        {
            RangeBase range = selection as RangeBase;
            if (range != null)
            {
                return CaptionOf(range.From.MemberUName) + " : " + CaptionOf(range.To.MemberUName);
            }
            return CaptionOf(selection.UniqueName);
        }

        private static int IconOf(Selection selection)
        {
            switch (selection.SelectionType)
            {
                case SelectionType.ChildrenOf:
                    return 225;
                case SelectionType.Descendants:
                case SelectionType.DescendantsOf:
                case SelectionType.DescendantsWith:
                    return 190;
                case SelectionType.Level:
                    return (int)Images.Level;
                case SelectionType.RangeOnLevel:
                    return 401;
                case SelectionType.RangeOverLevels:
                    return 402;
                default:
                    return -1;
            }
        }
    }
}
