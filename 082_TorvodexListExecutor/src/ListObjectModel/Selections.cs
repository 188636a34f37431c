using System.Collections.Generic;

namespace Torvodex.List.Executor.ListObjectModel
{
    /// <summary>The kinds of step of a structure selection.</summary>
    public enum SelectionType
    {
        MemberSelection,
        ChildrenOf,
        Descendants,
        DescendantsOf,
        DescendantsWith,
        Level,
        RangeOnLevel,
        RangeOverLevels,
        Comment
    }

    /// <summary>Which descendants a Descendants step takes.</summary>
    public enum DescendantsType
    {
        Descendants,
        DescendantsOnLevel
    }

    /// <summary>The MDX Descendants flag of a Descendants step.</summary>
    public enum DescendantsFlag
    {
        Self,
        After,
        Before,
        BeforeAndAfter,
        SelfAndAfter,
        SelfAndBefore,
        SelfBeforeAfter,
        Leaves
    }

    /// <summary>A list of selection steps.</summary>
    public class GenericList<T> : List<T>
    {
    }

    /// <summary>One step of a structure selection, naming the member or level it starts from.</summary>
    public abstract class Selection
    {
        protected Selection(SelectionType selectionType, TypedString uniqueName)
        {
            SelectionType = selectionType;
            UniqueName = uniqueName;
        }

        public SelectionType SelectionType { get; private set; }

        public TypedString UniqueName { get; private set; }
    }

    /// <summary>One member.</summary>
    public class MemberSelection : Selection
    {
        public MemberSelection(TypedString uniqueName)
            : base(SelectionType.MemberSelection, uniqueName)
        {
        }
    }

    /// <summary>All members of a level.</summary>
    public class LevelSelection : Selection
    {
        public LevelSelection(TypedString uniqueName)
            : base(SelectionType.Level, uniqueName)
        {
        }
    }

    /// <summary>The children of a member.</summary>
    public class Children : Selection
    {
        public Children(TypedString uniqueName)
            : base(SelectionType.ChildrenOf, uniqueName)
        {
        }
    }

    /// <summary>The descendants of a member, down to a level, with the Descendants flag.</summary>
    public class Descendants : Selection
    {
        public Descendants(DescendantsType type, TypedString uniqueName, TypedString level, DescendantsFlag flag)
            : base(SelectionType.Descendants, uniqueName)
        {
            Type = type;
            LevelUName = level;
            Flag = flag;
        }

        public DescendantsType Type { get; private set; }

        public TypedString LevelUName { get; private set; }

        public DescendantsFlag Flag { get; private set; }
    }

    /// <summary>One end of a range.</summary>
    public class RangeMember
    {
        public RangeMember(TypedString memberUName)
        {
            MemberUName = memberUName;
        }

        public TypedString MemberUName { get; private set; }
    }

    /// <summary>The members between two members.</summary>
    public abstract class RangeBase : Selection
    {
        protected RangeBase(SelectionType type, TypedString from, TypedString to)
            : base(type, from)
        {
            From = new RangeMember(from);
            To = new RangeMember(to);
        }

        public RangeMember From { get; private set; }

        public RangeMember To { get; private set; }
    }

    /// <summary>The members between two members of one level.</summary>
    public class RangeOnLevel : RangeBase
    {
        public RangeOnLevel(TypedString from, TypedString to)
            : base(SelectionType.RangeOnLevel, from, to)
        {
        }
    }

    /// <summary>The members between two members, in hierarchy order across levels.</summary>
    public class RangeOverLevels : RangeBase
    {
        public RangeOverLevels(TypedString from, TypedString to)
            : base(SelectionType.RangeOverLevels, from, to)
        {
        }
    }
}
