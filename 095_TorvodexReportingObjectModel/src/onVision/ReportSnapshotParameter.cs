/*
 * Holds one parameter of a report snapshot: a context object that must be a variable, plus a
 * string value, with XML load and save. LoadXml reads the variable ID, remaps it through the
 * optional ID manager, resolves it against the parent snapshot's catalog owner and report
 * definition context, then reads the value; SaveXml writes those two elements back. The Variable
 * getter drops a variable whose inner object is marked deleted, so later saves skip it.
 */
#region Using Directives

using System;

using Torvodex.Reporting.Common;
using Torvodex.Common.Tools.Diagnostics;
using Torvodex.Common.ObjectModel;
using AlnoLix.ObjectModel;

using Exception=System.Exception;
using CreateError=Torvodex.Common.Tools.Diagnostics.CreateException;

#endregion

namespace Torvodex.Reporting.ObjectModel.onVision
{
    internal class ReportSnapshotParameter : IReportSnapshotParameter
    {
        #region fields
        private ReportSnapshot parent;
        private IContextObject variable;
        private string value;
        #endregion

        #region properties

        /// <summary>
        /// Gets the variable.
        /// </summary>
        /// <value>The variable.</value>
        public IContextObject Variable
        {
            get
            {
                // Clears the field itself, not just the returned value, so once this getter has
                // run ToString, Equals and SaveXml also see null.
                if(variable != null && variable.InnerObject != null
                    && (variable.InnerObject as IVariableBase).IsDeleted)
                    variable = null;
                
                return variable;
            }
            set
            {
                // Null and non-variable context objects are ignored silently, leaving the previous
                // variable in place.
                if(value == null)
                    return;

                if(value.Type != ContextObjectType.Variable)
                    return;

                variable = value;
            }
        }

        /// <summary>
        /// Gets or sets the value.
        /// </summary>
        /// <value>The value.</value>
        public string Value
        {
            get { return value; }
            set { this.value = value; }
        }

        #endregion

        #region Constructor

        public ReportSnapshotParameter(ReportSnapshot _parent)
        {
            parent = _parent;
        }

        #endregion

        #region ToString

        public override string ToString()
        {
            return string.Format("SnapshotParameter ({0})", variable);
        }

        #endregion

        #region Equality

        public override bool Equals(object obj)
        {
            // Two parameters are equal when they share the same parent snapshot and the same
            // variable reference; the value is not compared.
            return DWCoreObjectUpdater.Equals<ReportSnapshotParameter>(this, obj,
                delegate(ReportSnapshotParameter a, ReportSnapshotParameter b)
                {
                    return (a.parent == b.parent
                        && a.variable == b.variable);
                });
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }

        #endregion

        #region Load / Save

        public bool LoadXml(XmlLoader loader, ContextObjectIDManager updater)
        {
            ContextObjectID variableID;
            if(!loader.ReadElement<ContextObjectID>("Variable", out variableID))
                return false;
            
            if(updater != null)
            {
                updater.Update(ref variableID);
            }
            // The ID is remapped before the lookup, so a parameter whose variable was re-created
            // under a new ID resolves to that new variable.
            variable = variableID.FindContextObject(parent.Parent.Catalog.Parent, parent.ReportDefinitionContext.ContextObject);

            if(!loader.ReadElement<string>("Value", out value))
                return false;

            return true;
        }

        public void SaveXml(XmlBuilder builder)
        {
            // A parameter without a variable writes nothing at all, so its value is dropped on
            // save.
            if (variable == null)
                return;
            builder.BeginElement("SnapshotParameter");
            builder.AddElement("Variable", variable.ID);
            builder.AddElement("Value", value);
            builder.EndElement();
        }

        #endregion
    }
}
