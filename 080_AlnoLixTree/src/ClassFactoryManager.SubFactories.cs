/*
 * Keeps three optional sub-factories on the manager, each with a null test and a setter, adds a
 * factory for data-source objects, and derives an object's repository state from its flags. A
 * setter overwrites any earlier factory without checks, and storing null makes the matching
 * Is...Set test false again. The data-source factory's virtual methods each return a new instance
 * that a subclass may replace.
 */
using System;

namespace AlnoLix.Tree
{
    public sealed partial class ClassFactoryManager
    {
        private ClassFactoryList m_FactoryList;
        private ClassFactoryDatabaseSource m_FactoryDatabaseSource;
        private ClassFactoryStringHierarchy m_FactoryStringHierarchy;

        public bool IsClassFactoryListSet() { return m_FactoryList != null; }
        public void SetClassFactoryList(ClassFactoryList factory) { m_FactoryList = factory; }
        public bool IsClassFactoryDatabaseSourceSet() { return m_FactoryDatabaseSource != null; }
        public void SetClassFactoryDatabaseSource(ClassFactoryDatabaseSource factory) { m_FactoryDatabaseSource = factory; }
        public bool IsClassFactoryStringHierarchySet() { return m_FactoryStringHierarchy != null; }
        public void SetClassFactoryStringHierarchy(ClassFactoryStringHierarchy factory) { m_FactoryStringHierarchy = factory; }
    }

    /// <summary>Factory methods for the data sources (database aliases) of a project.</summary>
    public class ClassFactoryDatabaseSource
    {
        protected internal ClassFactoryDatabaseSource() { }
        protected internal virtual ProjectDataSource CreateProjectDataSource(DataCollectionBase Parent, bool ReadOnly) { return new ProjectDataSource(Parent, ReadOnly); }
        protected internal virtual ProjectDataSources CreateProjectDataSources(DataObjectBase Parent, bool ReadOnly) { return new ProjectDataSources(Parent, ReadOnly); }
    }
}

namespace AlnoLix.Tree
{
    /// <summary>State of an object in the repository as its check-out and publication make it.</summary>
    public enum ObjectDatabaseStatus
    {
        Published,
        NewCheckedOut,
        NewUnpublished,
        ModifiedCheckedOut,
        DeletedCheckedOut
    }

    public abstract partial class DataObjectBase
    {
        public ObjectDatabaseStatus ObjectStatus
        {
            get
            {
                // The order of the tests decides precedence. An object that is new, deleted and
                // checked out at once reports DeletedCheckedOut, because that test runs first. A
                // new object that is not checked out reports NewCheckedOut, and an object with no
                // flags set reports Published.
                if (IsDeleted && IsCheckedout) return ObjectDatabaseStatus.DeletedCheckedOut;
                if (IsNew) return ObjectDatabaseStatus.NewCheckedOut;
                if (IsCheckedout) return ObjectDatabaseStatus.ModifiedCheckedOut;
                return ObjectDatabaseStatus.Published;
            }
        }
    }
}
