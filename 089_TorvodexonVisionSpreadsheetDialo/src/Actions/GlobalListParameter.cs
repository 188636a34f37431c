/*
 * Defines an action parameter that accepts only global-list context objects. Both constructors
 * hand the action, and optionally a preset context object, to the base class and then call Init,
 * which limits the allowed types to GlobalList. Fixed overrides supply the localized display name,
 * the GlobalList parameter type, the DynPara structure mode and the Value column for showing the
 * context object. Equality keeps the base comparison and adds an exact runtime type check.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using Torvodex.Reporting.Common;
using Torvodex.Reporting.Controls;

using Torvodex.Common.ObjectModel;
using Torvodex.onVision.SpreadSheetDialogs;

using Torvodex.onVision.SpreadsheetDialogs.Resources;


namespace Torvodex.onVision.SpreadsheetDialogs.Actions
{
    public class GlobalListParameter : ContextObjectParameterBase
    {
        /// <summary>
        /// Erzeugt einen Parameter.
        /// </summary>
        public GlobalListParameter(IAction action)
            : base(action)
        {
            // Runs after the base constructor in both constructors, so every instance has its
            // allowed types restricted before it is used.
            this.Init();
        }

        /// <summary>
        /// Erzeugt einen Parameter mit einem Kontextobjekt.
        /// </summary>
        /// <param name="contextObj">Ein Kontextobjekt.</param>
        public GlobalListParameter(IAction action, IContextObject contextObj)
            : base(action, contextObj)
        {
            this.Init();
        }

        #region Met/Properties
        public override string Name
        {
            get
            {
                return Strings.ACTIONS_PARAMETER_NAME_GLOBALLIST;
            }
        }

        public override ParameterTypes Type
        {
            get
            {
                return ParameterTypes.GlobalList;
            }
        }

        public override ContextStructureMode StructureMode
        {
            get
            {
                return ContextStructureMode.DynPara;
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
        /// Writes nothing beyond the base class and pairs with ReadXmlInt. Any field added here
        /// must be read back there in the same order.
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
            // Equals only adds a type check on top of base.Equals. Objects equal here are
            // therefore also equal by the base, so reusing the base hash keeps them on the same
            // hash code.
            return base.GetHashCode();
        }

        public override bool Equals(object obj)
        {
            // The type check below rejects an instance of another subclass even when the base
            // comparison matches, for example a VariableParameter.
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
        /// Two nulls are equal, and a null left with a non-null right is not. Otherwise the
        /// instance Equals decides, including its type check.
        /// </summary>
        public static bool Equals(GlobalListParameter left, GlobalListParameter right)
        {
            if (left == null)
            {
                return right == null;
            }
            return left.Equals(right);
        }
        #endregion
        #region Methods

        // Private Methods (1) 

        private void Init()
        {
            // A capacity of 1 fits the single entry, because only GlobalList context objects are
            // allowed for this parameter.
            List<ContextObjectType> objs = new List<ContextObjectType>(1);
            objs.Add(ContextObjectType.GlobalList);
            base.SetAllowedTypes(objs);
        }

        #endregion
    }
}
