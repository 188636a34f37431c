using System;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.ServerMessages;
using AlnoLix.SharedTypes;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
    /// <summary>
    /// This is a factory class to create subclasses in stead of the original class if needed.
    /// </summary>
    ///
    public class ClassFactorySharedMedia
    {
        /// <summary>
        /// The factory will not create any instances but use this constructor to limit the access.
        /// </summary>
        ///
        protected internal ClassFactorySharedMedia()
        {
        }

        /// <summary>
        /// This function creates instance of the desired sub class.
        /// </summary>
        ///
        /// <remarks>
        /// This is virtual method for class 'ProjectMediaType'.
        /// </remarks>
        ///
        protected internal virtual ProjectMediaType CreateProjectMediaType(DataCollectionBase Parent, bool ReadOnly)
        {
            // Subclasses override these factory methods to return derived types; every other
            // caller gets the base classes.
            return new ProjectMediaType(Parent, ReadOnly);
        }

        /// <summary>
        /// This function creates instance of the desired sub class.
        /// </summary>
        ///
        /// <remarks>
        /// This is virtual method for class 'ProjectMediaTypes'.
        /// </remarks>
        ///
        protected internal virtual ProjectMediaTypes CreateProjectMediaTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectMediaTypes(Parent, ReadOnly);
        }

        /// <summary>
        /// This function creates instance of the desired sub class.
        /// </summary>
        ///
        /// <remarks>
        /// This is virtual method for class 'ProjectSharedMedia'.
        /// </remarks>
        ///
        protected internal virtual ProjectSharedMedia CreateProjectSharedMedia(DataCollectionBase Parent, Guid idIDProjectMediaType, bool ReadOnly)
        {
            // idIDProjectMediaType is not used by this default implementation; it is there for
            // overrides that select a subclass per media type.
            return new ProjectSharedMedia(Parent, ReadOnly);
        }

        /// <summary>
        /// This function creates instance of the desired sub class.
        /// </summary>
        ///
        /// <remarks>
        /// This is virtual method for class 'ProjectSharedMedias'.
        /// </remarks>
        ///
        protected internal virtual ProjectSharedMedias CreateProjectSharedMedias(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectSharedMedias(Parent, ReadOnly);
        }

        /// <summary>
        /// This function creates instance of the desired sub class.
        /// </summary>
        ///
        /// <remarks>
        /// This is virtual method for class 'ProjectSharedMediaHistory'.
        /// </remarks>
        ///
        protected internal virtual ProjectSharedMediaHistory CreateProjectSharedMediaHistory(DataObjectBase Parent)
        {
            return new ProjectSharedMediaHistory(Parent);
        }

        /// <summary>
        /// This function creates instance of the desired sub class.
        /// </summary>
        ///
        /// <remarks>
        /// This is virtual method for class 'ProjectSharedMediaHistories'.
        /// </remarks>
        ///
        protected internal virtual ProjectSharedMediaHistories CreateProjectSharedMediaHistories()
        {
            // Unlike the other factory methods, the histories collection is created without a
            // parent argument.
            return new ProjectSharedMediaHistories();
        }


    }
}
