using System;


namespace AlnoLix.Tree
{
	/// <summary>
	/// Helper class with factory methods for project calculation and project list objects.
	/// </summary>
    public class ClassFactoryList
	{
		#region Construction
        /// <summary>
        /// Constructor
        /// </summary>
        protected internal ClassFactoryList()
		{
		}
		#endregion

        #region protected internal virtual ProjectCalculation CreateProjectCalculation(DataCollectionBase Parent, bool ReadOnly)
        /// <summary>
        /// Creates a new project calculation
        /// </summary>
        protected internal virtual ProjectCalculation CreateProjectCalculation(DataCollectionBase Parent, bool ReadOnly)
        {
            // The parent collection and the read-only flag are passed straight to the object, and
            // this factory keeps no reference to the created instance.
            return new ProjectCalculation(Parent, ReadOnly);
        }
        #endregion
        #region protected internal virtual ProjectCalculations CreateProjectCalculations(DataObjectBase Parent, bool ReadOnly)
        /// <summary>
        /// Creates a new project calculation collection
        /// </summary>
        protected internal virtual ProjectCalculations CreateProjectCalculations(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectCalculations(Parent, ReadOnly);
        }
        #endregion
        #region protected internal virtual ProjectCalculationHistory CreateProjectCalculationHistory(DataObjectBase Parent)
        /// <summary>
        /// Creates a new project calculation history entry
        /// </summary>
        protected internal virtual ProjectCalculationHistory CreateProjectCalculationHistory(DataObjectBase Parent)
        {
            return new ProjectCalculationHistory(Parent);
        }
        #endregion
        #region protected internal virtual ProjectCalculationHistories CreateProjectCalculationHistories()
        /// <summary>
        /// Creates a new project calculation history collection
        /// </summary>
        protected internal virtual ProjectCalculationHistories CreateProjectCalculationHistories()
        {
            // History collections are created without a parent or read-only flag, unlike the list
            // and calculation collections above.
            return new ProjectCalculationHistories();
        }
        #endregion
        #region protected internal virtual ProjectList CreateProjectList(DataCollectionBase Parent, Guid idIDProjectListType, bool ReadOnly)
        /// <summary>
        /// Creates a new project list
        /// </summary>
        protected internal virtual ProjectList CreateProjectList(DataCollectionBase Parent, Guid idIDProjectListType, bool ReadOnly)
        {
            // The idIDProjectListType argument is not passed to the created list, which receives
            // only its parent and read-only flag.
            return new ProjectList(Parent, ReadOnly);
        }
        #endregion
        #region protected internal virtual ProjectLists CreateProjectLists(DataObjectBase Parent, bool ReadOnly)
        /// <summary>
        /// Creates a new project list collection
        /// </summary>
        protected internal virtual ProjectLists CreateProjectLists(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectLists(Parent, ReadOnly);
        }
        #endregion
        #region protected internal virtual ProjectListHistory CreateProjectListHistory(DataObjectBase Parent)
        /// <summary>
        /// Creates a new project list history entry
        /// </summary>
        protected internal virtual ProjectListHistory CreateProjectListHistory(DataObjectBase Parent)
        {
            // History entries take a DataObjectBase parent, the owning object, rather than a
            // collection.
            return new ProjectListHistory(Parent);
        }
        #endregion
        #region protected internal virtual ProjectListHistories CreateProjectListHistories()
        /// <summary>
        /// Creates a new project list history collection
        /// </summary>
        protected internal virtual ProjectListHistories CreateProjectListHistories()
        {
            return new ProjectListHistories();
        }
        #endregion
        #region protected internal virtual ProjectListType CreateProjectListType(DataCollectionBase Parent, bool ReadOnly)
        /// <summary>
        /// Creates a new project list type
        /// </summary>
        protected internal virtual ProjectListType CreateProjectListType(DataCollectionBase Parent, bool ReadOnly)
        {
            // List types follow the same pattern as lists: one member factory and one collection
            // factory, each with a read-only flag.
            return new ProjectListType(Parent, ReadOnly);
        }
        #endregion
        #region protected internal virtual ProjectListTypes CreateProjectListTypes(DataObjectBase Parent, bool ReadOnly)
        /// <summary>
        /// Creates a new project list type collection
        /// </summary>
        protected internal virtual ProjectListTypes CreateProjectListTypes(DataObjectBase Parent, bool ReadOnly)
        {
            return new ProjectListTypes(Parent, ReadOnly);
        }
        #endregion
   }
}
