/*
 * Supplies the default creators for project variable objects, their collections, their history
 * records and their history collections. Each creator is a virtual method that constructs the
 * matching type from the arguments it receives. A derived factory can override single creators to
 * return its own subclasses and keep the rest.
 */
using System;

namespace AlnoLix.Tree
{
    /// <summary>
    /// Summary description for ClassFactoryVariable.
    /// </summary>
    /// This class contains all default creators for variable classes.
    /// If you want to create custom objects, you have two options:
    ///     1. Override this class and set it as the active class (activeFactory) on run-time.
    ///     2. Create a new ClassFactory that derives from this class and override only the Creator methods that you need
    public class ClassFactoryVariable
    {
        /// <summary>
        /// Being protected internal, the constructor can be called only from derived factories or
        /// from code in this assembly.
        /// </summary>
        protected internal ClassFactoryVariable() {}

        /// <summary>
        /// Member creators take the owning collection and a read-only flag, and collection creators
        /// take the owning data object; both pass these straight to the constructor.
        /// </summary>
        protected internal virtual ProjectVariable CreateProjectVariable(AlnoLix.Tree.DataCollectionBase Parent, Boolean ReadOnly)
        {
            return new AlnoLix.Tree.ProjectVariable(Parent, ReadOnly);
        }

        protected internal virtual ProjectVariables CreateProjectVariables(DataObjectBase Parent, Boolean ReadOnly)
        {
            return new AlnoLix.Tree.ProjectVariables(Parent, ReadOnly);
        }

        /// <summary>
        /// History records receive only their parent object.
        /// </summary>
        protected internal virtual ProjectVariableHistory CreateProjectVariableHistory(DataObjectBase Parent)
        {
            return new AlnoLix.Tree.ProjectVariableHistory(Parent);
        }

        /// <summary>
        /// History collections are created without any arguments, unlike the history records they
        /// hold.
        /// </summary>
        protected internal virtual ProjectVariableHistories CreateProjectVariableHistories()
        {
            return new AlnoLix.Tree.ProjectVariableHistories();
        }

        protected internal virtual ProjectVariableRoleValue CreateProjectVariableRoleValue(AlnoLix.Tree.DataCollectionBase Parent, Boolean ReadOnly)
        {
            return new AlnoLix.Tree.ProjectVariableRoleValue(Parent, ReadOnly);
        }

        protected internal virtual ProjectVariableRoleValues CreateProjectVariableRoleValues(DataObjectBase Parent, Boolean ReadOnly)
        {
            return new AlnoLix.Tree.ProjectVariableRoleValues(Parent, ReadOnly);
        }

        protected internal virtual ProjectVariableRoleValueHistory CreateProjectVariableRoleValueHistory(DataObjectBase Parent)
        {
            return new AlnoLix.Tree.ProjectVariableRoleValueHistory(Parent);
        }

        protected internal virtual ProjectVariableRoleValueHistories CreateProjectVariableRoleValueHistories()
        {
            return new AlnoLix.Tree.ProjectVariableRoleValueHistories();
        }

        protected internal virtual ProjectVariableValue CreateProjectVariableValue(AlnoLix.Tree.DataCollectionBase Parent, Boolean ReadOnly)
        {
            return new AlnoLix.Tree.ProjectVariableValue(Parent, ReadOnly);
        }

        protected internal virtual ProjectVariableValues CreateProjectVariableValues(DataObjectBase Parent, Boolean ReadOnly)
        {
            return new AlnoLix.Tree.ProjectVariableValues(Parent, ReadOnly);
        }

        protected internal virtual ProjectVariableValueHistory CreateProjectVariableValueHistory(DataObjectBase Parent)
        {
            return new AlnoLix.Tree.ProjectVariableValueHistory(Parent);
        }

        protected internal virtual ProjectVariableValueHistories CreateProjectVariableValueHistories()
        {
            return new AlnoLix.Tree.ProjectVariableValueHistories();
        }

        
    }
}
