/*
 * Copies report and project variables to XML and back onto existing or new variables. The
 * single-variable Export writes ID, name, system flag, description and context object ID, plus
 * value, default and persistence for non-system variables; the collection Export calls Copy with
 * the builder on each user variable inside a ReportVariables element. Import accepts either a list
 * element or a single-variable element, finds or creates a target for each entry and calls
 * Overwrite on it, which reads the same fields back. A ContextObjectIDManager maps old context
 * object IDs to newly created ones, so repeated pastes of one ID reuse one variable.
 */
#region Using Directives

using System;
using System.Collections.Generic;

using Torvodex.Common.ObjectModel;
using Torvodex.Reporting.Common;
using Torvodex.Common.Tools.Diagnostics;
using AlnoLix.ObjectModel;

using Exception=System.Exception;
using CreateError=Torvodex.Common.Tools.Diagnostics.CreateException;

#endregion

namespace Torvodex.Reporting.ObjectModel.onVision
{
    internal class ReportVariableCopyAndOverwriteHelper
    {
        #region ReportVariable
        /// <summary>
        /// Exports the variable to the builder.
        /// </summary>
        /// <param name="builder">The builder.</param>
        protected internal static void Export(IVariableBase variable, XmlBuilder builder)
        {
            builder.BeginElement("ReportVariable", "ID", variable.ID);
            builder.AddAttribute("Name", variable.UniqueName);
            builder.AddAttribute("SystemVariable", variable.IsSystemVariable);

            builder.AddElement("Description", variable.Description);
            builder.AddElement("ContextObjectID", variable.ContextObject.ID);

            // System variables carry no value fields here; Overwrite likewise leaves those fields
            // untouched for them.
            if(!variable.IsSystemVariable)
            {
                builder.AddElement("Value", variable.Value);
                builder.AddElement("DefaultValue", variable.DefaultValue);
                builder.AddElement("Persistent", variable.IsPersistent);
            }

            builder.EndElement();
        }

        /// <summary>
        /// Overwrites the variable to loader.
        /// </summary>
        /// <param name="loader">The loader.</param>
        protected internal static void Overwrite(IVariableBase variable, XmlLoader loader)
        {
            // Any other node name leaves the variable unchanged and calls no Update.
            if(loader.NodeName.CompareTo("ReportVariable") == 0
                || loader.NodeName.CompareTo("ProjectVariable") == 0)
            {
                string uniqueName;
                string description;
                string value;
                string defaultValue;
                bool isPersistent;
                bool isSystemVariable;

                loader.ReadAttribute("SystemVariable", out isSystemVariable);
                loader.ReadAttribute<string>("Name", out uniqueName);
                loader.ReadElement<string>("Description", out description);
                loader.ReadElement<string>("Value", out value);
                loader.ReadElement<string>("DefaultValue", out defaultValue);
                loader.ReadElement<bool>("Persistent", out isPersistent);

                // Description is applied to every variable, system or not; name, value, default
                // and persistence only to non-system ones, so a system variable keeps its name.
                variable.Description = description;
                if(!isSystemVariable)
                {
                    variable.UniqueName = uniqueName;
                    variable.Value = value;
                    variable.DefaultValue = defaultValue;
                    variable.IsPersistent = isPersistent;
                }

                variable.Update();
            }
        }
        #endregion

        #region ReportVariables

        /// <summary>
        /// Exports the variables to an xml builder.
        /// </summary>
        /// <param name="variables"></param>
        /// <param name="builder"></param>
        protected internal static void Export(IReportVariables variables, XmlBuilder builder)
        {
            builder.BeginElement("ReportVariables");
            foreach(IReportVariable variable in variables)
            {
                // System and system-user variables are left out, so a pasted list only recreates
                // user-defined variables.
                if(!variable.IsSystemUserVariable && !variable.IsSystemVariable)
                {
                    variable.Copy(builder);
                }
            }
            builder.EndElement();
        }

        protected internal static IList<IReportVariable> Import(IReportVariables variables,
            XmlLoader loader, ContextObjectIDManager coManager, bool createNew)
        {
            // Collects every variable that was matched or created and then overwritten; a node
            // name of neither form yields an empty list.
            IList<IReportVariable> createdVariables = new List<IReportVariable>();

            IReportVariable variable = null;
            string oldCoID = null;
            
            if(loader.NodeName.CompareTo("ReportVariables") == 0
                || loader.NodeName.CompareTo("ProjectVariables") == 0)
            {
                loader.ForEachChildElement(delegate()
                {
                    // Reset for each child so a variable matched for a previous entry is not
                    // overwritten again when this entry finds none.
                    variable = null;
                    loader.ReadElement<string>("ContextObjectID", out oldCoID);
                    
                    ContextObjectID contextObjectID = new ContextObjectID(oldCoID);

                    bool isSystemVariable;
                    loader.ReadAttribute<bool>("SystemVariable", out isSystemVariable);

                    // A non-global system variable is matched by name against the existing system
                    // variables rather than by ID; a system variable with a global ID matches no
                    // branch and is skipped.
                    if(isSystemVariable && !contextObjectID.IsGlobal)
                    {
                        string uniqueName;
                        loader.ReadAttribute<string>("Name", out uniqueName);
                        foreach (IReportVariable var in variables)
                        {
                            if(var.IsSystemVariable && var.UniqueName.CompareTo(uniqueName) == 0)
                            {
                                variable = var;
                                break;
                            }
                        }
                    }
                    else if(!isSystemVariable)
                    {
                        // Without createNew an existing variable with the same ID is reused;
                        // otherwise a new one is created unless the ID manager already maps the
                        // old ID. Example: pasting the same entry twice with createNew true
                        // creates the variable on the first pass, and on the second finds the
                        // mapping and reuses that variable.
                        if(!createNew && variables[contextObjectID.ID] != null)
                        {
                            variable = variables[contextObjectID.ID];
                        }
                        else if(!coManager.Contains(contextObjectID))
                        {
                            // Created under a placeholder name with an empty value and
                            // description; Overwrite then replaces those fields from the XML.
                            variable = variables.Add("NewPastedVariable", string.Empty, string.Empty, false);
                            // Records old ID to new ID so later entries, or later pastes using the
                            // same manager, resolve to this variable.
                            coManager.Add(contextObjectID, variable.ContextObject.ID);
                        }
                        else
                        {
                            // The old ID was already mapped by an earlier paste: the variable
                            // created for it is the one meant.
                            coManager.Update(ref contextObjectID);
                            variable = variables[contextObjectID.ID];
                        }
                    }

                    if(variable != null)
                    {
                        // Overwrite reads the fields back from the loader and updates the variable
                        // before it is added to the result.
                        variable.Overwrite(loader);
                        createdVariables.Add(variable);
                    }
                });
                return createdVariables;
            }

            // Single-variable form: the same matching rules as the list branch, applied once to
            // the current node.
            if(loader.NodeName.CompareTo("ReportVariable") == 0
                || loader.NodeName.CompareTo("ProjectVariable") == 0)
            {
                loader.ReadElement<string>("ContextObjectID", out oldCoID);
                
                ContextObjectID contextObjectID = new ContextObjectID(oldCoID);

                bool isSystemVariable;
                loader.ReadAttribute<bool>("SystemVariable", out isSystemVariable);
                if(isSystemVariable && !contextObjectID.IsGlobal)
                {
                    string uniqueName;
                    loader.ReadAttribute<string>("Name", out uniqueName);
                    foreach (IReportVariable var in variables)
                    {
                        if(var.IsSystemVariable && var.UniqueName.CompareTo(uniqueName) == 0)
                        {
                            variable = var;
                            break;
                        }
                    }
                }
                else if(!isSystemVariable)
                {
                    if(!createNew && variables[contextObjectID.ID] != null)
                    {
                        variable = variables[contextObjectID.ID];
                    }
                    else if(!coManager.Contains(contextObjectID))
                    {
                        variable = variables.Add("NewPastedVariable", string.Empty, string.Empty, false);
                        coManager.Add(contextObjectID, variable.ContextObject.ID);
                    }
                    else
                    {
                        coManager.Update(ref contextObjectID);
                        variable = variables[contextObjectID.ID];
                    }
                }

                if(variable != null)
                {
                    // Here the variable is added to the result before it is overwritten, the
                    // reverse of the list branch; the returned list holds the same object either
                    // way.
                    createdVariables.Add(variable);
                    variable.Overwrite(loader);
                }
            }

            // Reached for the single-variable form and for any node name of neither form, which
            // returns an empty list.
            return createdVariables;
        }
        #endregion
    }
}
