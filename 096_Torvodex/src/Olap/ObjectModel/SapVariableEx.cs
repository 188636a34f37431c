/*
 * Extends a SAP cube variable so it can be linked to a project-wide variable of the common
 * subsystem. The link is stored in the database alias's SapVariableLinks, keyed by cube unique
 * name and variable unique name and holding the variable GUID. Variable and Value resolve through
 * that link, the setter writes it after checking out the alias, and IsValid checks that a stored
 * link still points at an existing variable. Equality and hashing use the unique name.
 */
using System;
using Torvodex.Olap.ObjectModel;
using Torvodex.Reporting.DatabaseObjectModel;
using AlnoLix.ObjectModel;
using Torvodex.Common.ObjectModel;

namespace Torvodex.Olap.ObjectModel
{
    //Local
    //Extension to Database
    internal sealed class SapVariableEx : Torvodex.Reporting.DatabaseObjectModel.Olap.SapVariable, ISapVariable
    {
        //Section of ISapVariable

        public SapVariableEx(Torvodex.Reporting.DatabaseObjectModel.Olap.SapVariables _parent)
            : base(_parent)
        {
        }

        public string Name
        {
            get { return base.Caption; }
        }

        /// <summary>
        /// Any entry type other than Optional counts as mandatory.
        /// </summary>
        public bool Mandatory
        {
            get { return base.EntryType != Torvodex.Reporting.DatabaseObjectModel.Olap.SapVariableEntryType.Optional; }
        }

        public ISapDatabaseAlias Parent
        {
            get { return ParentCube.Parent as ISapDatabaseAlias; }
        }

        public ICube Cube
        {
            get { return ParentCube; }
        }

        /// <summary>
        /// Yields the linked common variable, or null when there is no alias, no link or no
        /// variable with the stored GUID.
        /// </summary>
        public Torvodex.Common.ObjectModel.IVariable Variable
        {
            get
            {
                DatabaseAlias alias = base.ParentDatabaseAlias as DatabaseAlias;

                if (null == alias)
                {
                    return null;
                }
                else
                {
                    SapVariableLinks links = alias.SapVariableLinks;
                    // Guid.Empty from FindLink marks an unlinked variable.
                    Guid variableGuid = links.FindLink(base.ParentCubeUniqueName, base.UniqueName);

                    if (variableGuid == Guid.Empty)
                    {
                        return null;
                    }
                    else
                    {
                        // The variable collection is reached from the alias through its parent
                        // project's common subsystem.
                        Torvodex.Common.ObjectModel.ICommonSubSystem commonSubSystem = alias.Parent.Parent.SubSystems[SubSystemType.Common] as Torvodex.Common.ObjectModel.ICommonSubSystem;
                        return commonSubSystem.Variables[variableGuid];
                    }
                }
            }
            set
            {
                // The setter reaches the alias through the parent cube, while the getter uses the
                // parent database alias.
                DatabaseAlias alias = ParentCube.Parent as DatabaseAlias;
                SapVariableLinks links = alias.SapVariableLinks;

                // The alias is checked out before its link table is changed.
                alias.CheckOut();

                // A null value removes the link. Otherwise the link is added with the variable's
                // ID.
                if (null == value)
                {
                    links.RemoveLink(ParentCube.UniqueName, base.UniqueName);
                }
                else
                {
                    links.AddLink(ParentCube.UniqueName, base.UniqueName, value.ID);
                }
            }
        }

        /// <summary>
        /// The value comes only from the linked common variable. An unlinked variable yields null.
        /// </summary>
        public override string Value
        {
            get
            {
                Torvodex.Common.ObjectModel.IVariable variable = Variable;

                if (null != variable)
                {
                    return variable.Value;
                }
                else
                {
                    return null;
                }
            }
        }

        //Section of override

        public override int GetHashCode()
        {
            // Matches Equals, which also compares the unique name.
            return UniqueName.GetHashCode();
        }

        public override bool Equals(object obj)
        {
            if ((null == obj) || (GetType() != obj.GetType()))
            {
                return false;
            }

            // String.Compare here is culture-sensitive and case-sensitive. The other object must
            // have exactly the same runtime type.
            return (0 == String.Compare(UniqueName, (obj as ISapVariable).UniqueName));
        }

        public override string ToString()
        {
            return Name;
        }

        /// <summary>
        /// An unlinked variable counts as valid. A linked one is valid only while its GUID still
        /// resolves to a variable in the common subsystem.
        /// </summary>
        public bool IsValid
        {
            get
            {
                DatabaseAlias alias = ParentCube.Parent as DatabaseAlias;
                SapVariableLinks links = alias.SapVariableLinks;
                Guid variableGuid = links.FindLink(ParentCube.UniqueName, base.UniqueName);

                if (variableGuid == Guid.Empty)
                {
                    return true;
                }
                else
                {
                    Torvodex.Common.ObjectModel.ICommonSubSystem commonSubSystem = alias.Parent.Parent.SubSystems[SubSystemType.Common] as Torvodex.Common.ObjectModel.ICommonSubSystem;

                    return (null != commonSubSystem.Variables[variableGuid]);
                }
            }
        }

        private Cube ParentCube
        {
            get 
            {
                // The owning collection is expected to be a SapVariablesEx, which carries the cube
                // the variable belongs to.
                return (base.Parent as SapVariablesEx).Cube;
            }
        }
    }
}
