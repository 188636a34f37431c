using System.Data.SqlClient;
using System.Data.SqlTypes;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
    /// <summary>
    /// The ClassFactoryXX classes help implementing the §§XX and §§XXs classes, gathering all
    /// code for creation of these class instances in one place. This is especially useful
    /// if a programmer wishes to change the actual classes or the constructors of the classes.
    /// During code generation, the code generator will automatically update the classes to
    /// incorporate any changes to the §§XX and §§XXs classes.
    /// </summary>
    public class ClassFactoryPlanning
    {
        /// <summary>
        /// The constructor.
        /// </summary>
        protected internal ClassFactoryPlanning() { }


        /// <summary>
        /// Factory method for §§ApplicationPlanning
        /// </summary>
        /// <returns>ApplicationPlanning.</returns>
        protected internal virtual ApplicationPlanning CreateApplicationPlanning(DataCollectionBase Parent, bool ReadOnly)
        {
            // ApplicationPlanning takes a collection as parent, while ApplicationPlannings takes
            // an object. This difference runs through all the pairs below.
            return new ApplicationPlanning(Parent, ReadOnly);
        }

        /// <summary>
        /// Factory method for §§ApplicationPlannings
        /// </summary>
        /// <returns>ApplicationPlannings.</returns>
        protected internal virtual ApplicationPlannings CreateApplicationPlannings(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationPlannings(Parent, ReadOnly);
        }

        /// <summary>
        /// Factory method for §§ApplicationPlanningHistory
        /// </summary>
        /// <returns>ApplicationPlanningHistory.</returns>
        protected internal virtual ApplicationPlanningHistory CreateApplicationPlanningHistory(DataObjectBase Parent)
        {
            // History objects take only a parent and have no read-only flag.
            return new ApplicationPlanningHistory(Parent);
        }

        /// <summary>
        /// Factory method for §§ApplicationPlanningHistories
        /// </summary>
        /// <returns>ApplicationPlanningHistories.</returns>
        protected internal virtual ApplicationPlanningHistories CreateApplicationPlanningHistories()
        {
            // History collections are built with no arguments and are expected to get their root
            // and parent through Init afterwards.
            return new ApplicationPlanningHistories();
        }

        /// <summary>
        /// Factory method for §§ApplicationPlanningActivityLog
        /// </summary>
        /// <returns>ApplicationPlanningActivityLog.</returns>
        protected internal virtual ApplicationPlanningActivityLog CreateApplicationPlanningActivityLog(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationPlanningActivityLog(Parent, ReadOnly);
        }

        /// <summary>
        /// Factory method for §§ApplicationPlanningActivityLogs
        /// </summary>
        /// <returns>ApplicationPlanningActivityLogs.</returns>
        protected internal virtual ApplicationPlanningActivityLogs CreateApplicationPlanningActivityLogs(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationPlanningActivityLogs(Parent, ReadOnly);
        }

        /// <summary>
        /// Factory method for §§ApplicationPlanningDefinition
        /// </summary>
        /// <returns>ApplicationPlanningDefinition.</returns>
        protected internal virtual ApplicationPlanningDefinition CreateApplicationPlanningDefinition(DataCollectionBase Parent, bool ReadOnly)
        {
            return new ApplicationPlanningDefinition(Parent, ReadOnly);
        }

        /// <summary>
        /// Factory method for §§ApplicationPlanningDefinitions
        /// </summary>
        /// <returns>ApplicationPlanningDefinitions.</returns>
        protected internal virtual ApplicationPlanningDefinitions CreateApplicationPlanningDefinitions(DataObjectBase Parent, bool ReadOnly)
        {
            return new ApplicationPlanningDefinitions(Parent, ReadOnly);
        }

        /// <summary>
        /// Factory method for §§ApplicationPlanningDefinitionHistory
        /// </summary>
        /// <returns>ApplicationPlanningDefinitionHistory.</returns>
        protected internal virtual ApplicationPlanningDefinitionHistory CreateApplicationPlanningDefinitionHistory(DataObjectBase Parent)
        {
            return new ApplicationPlanningDefinitionHistory(Parent);
        }

        /// <summary>
        /// Factory method for §§ApplicationPlanningDefinitionHistories
        /// </summary>
        /// <returns>ApplicationPlanningDefinitionHistories.</returns>
        protected internal virtual ApplicationPlanningDefinitionHistories CreateApplicationPlanningDefinitionHistories()
        {
            return new ApplicationPlanningDefinitionHistories();
        }
    }
}
