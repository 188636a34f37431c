/*
 * Defines an action parameter that accepts only variable context objects. Each constructor passes
 * the action, and optionally a context object, to the base class and then calls Init to set the
 * allowed types. Fixed overrides give the localized name, the Variable parameter type, the VarPara
 * structure mode and the Value column for display. Equality requires the base comparison to
 * succeed and the runtime types to match exactly.
 */
using System;
using System.Collections.Generic;

using System.Windows.Forms;

using Torvodex.Common.ObjectModel;
using Torvodex.onVision.SpreadSheetDialogs;

using Torvodex.Reporting.Common;
using Torvodex.Reporting.Controls;

using Torvodex.onVision.SpreadsheetDialogs.Resources;


namespace Torvodex.onVision.SpreadsheetDialogs.Actions
{
    public class VariableParameter : ContextObjectParameterBase
    {
        /// <summary>
        /// Erzeugt einen Parameter.
        /// </summary>
        public VariableParameter(IAction action)
            : base(action)
        {
            // Init must follow the base constructor so the allowed-type list holds only Variable
            // from the start.
            this.Init();
        }

        /// <summary>
        /// Erzeugt einen Parameter mit einem Kontextobjekt.
        /// </summary>
        /// <param name="contextObj">Ein Kontextobjekt.</param>
        public VariableParameter(IAction action, IContextObject contextObj)
            : base(action, contextObj)
        {
            this.Init();
        }
        #region Met/Properties
        public override string Name
        {
            get
            {
                return Strings.ACTIONS_PARAMETER_NAME_VARIABLE;
            }
        }

        public override ParameterTypes Type
        {
            get
            {
                return ParameterTypes.Variable;
            }
        }

        public override ContextStructureMode StructureMode
        {
            get
            {
                return ContextStructureMode.VarPara;
            }
        }


        public override LVColumns ContextObjColumn
        {
            get
            {
                return LVColumns.Value;
            }
        }



        #endregion
        #region Abstract methods

        /// <summary>
        /// Contributes no XML of its own. If fields are added, the write and read hooks must stay
        /// symmetric.
        /// </summary>
        protected override void WriteXmlInt(XmlBuilder builder)
        {

        }

        protected override void ReadXmlInt(XmlLoader loader)
        {

        }

        #endregion
        #region Methods (0)

        // Public Methods (3) 

        public override int GetHashCode()
        {
            // Equal instances here are always equal by base.Equals, since only a type check is
            // added, so the base hash stays consistent with this Equals.
            return base.GetHashCode();
        }

        public override bool Equals(object obj)
        {
            // Base equality is checked first. The exact type comparison then keeps a
            // GlobalListParameter with matching base state from counting as equal.
            if (!base.Equals(obj))
            {
                return false;
            }
            if (obj == null)
            {
                return false;
            }
            if (this.GetType() != obj.GetType())
            {
                return false;
            }
            return true;
        }
        /// <summary>
        /// Null-aware helper: null equals only null. Otherwise it defers to the instance Equals.
        /// </summary>
        public static bool Equals(VariableParameter left, VariableParameter right)
        {
            if (left == null)
            {
                return right == null;
            }
            return left.Equals(right);
        }
        #endregion
        private void Init()
        {
            // A single entry, so Variable is the only context object type this parameter accepts.
            List<ContextObjectType> objs = new List<ContextObjectType>();
            objs.Add(ContextObjectType.Variable);
            base.SetAllowedTypes(objs);
        }
    }
}
