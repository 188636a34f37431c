/*
 * Three event argument classes, each carrying one string-hierarchy object (a hierarchy, a member
 * or a member collection) that is given to the constructor and exposed read-only.
 */
using System;

namespace Torvodex.Olap.ObjectModel.Events
{
    public class StringHierarchyEventArgs : EventArgs
    {
        public StringHierarchyEventArgs(IStringHierarchy hierarchy)
        {
            StringHierarchy = hierarchy;
        }

        /// <summary>
        /// The private setter means only the constructor assigns the hierarchy, so handlers see the
        /// object the event was raised with.
        /// </summary>
        public IStringHierarchy StringHierarchy { get; private set; }
    }

    public class StringHierarchyMemberEventArgs : EventArgs
    {
        public StringHierarchyMemberEventArgs(IStringHierarchyMember member)
        {
            Member = member;
        }

        public IStringHierarchyMember Member { get; private set; }
    }

    public class StringHierarchyMemberCollectionEventArgs : EventArgs
    {
        public StringHierarchyMemberCollectionEventArgs(IStringHierarchyMemberCollection members)
        {
            Members = members;
        }

        public IStringHierarchyMemberCollection Members { get; private set; }
    }
}
