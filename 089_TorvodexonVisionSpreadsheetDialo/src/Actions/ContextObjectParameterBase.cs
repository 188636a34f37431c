using System;
using System.Collections.Generic;
using Torvodex.onVision.SpreadSheetDialogs;
using Torvodex.onVision.SpreadsheetDialogs.Resources;
using Torvodex.Reporting.Common;

namespace Torvodex.onVision.SpreadsheetDialogs.Actions
{
    /// <summary>
    /// A parameter that names a context object (a variable, a global list …) of the allowed types;
    /// saved as the object's id, subclasses add their own XML in WriteXmlInt/ReadXmlInt.
    /// </summary>
    public abstract class ContextObjectParameterBase : ActionParameter
    {
        private readonly List<ContextObjectType> _allowedTypes = new List<ContextObjectType>();
        private IContextObject _contextObject;
        private ContextObjectID _contextObjectID = ContextObjectID.Empty;

        protected ContextObjectParameterBase(IAction action)
            : base(action)
        {
        }

        protected ContextObjectParameterBase(IAction action, IContextObject contextObj)
            : base(action)
        {
            ContextObject = contextObj;
        }

        /// <summary>How the object picker shows the context objects.</summary>
        public abstract ContextStructureMode StructureMode { get; }

        /// <summary>The column of the picker's list that shows the chosen object.</summary>
        public abstract LVColumns ContextObjColumn { get; }

        public IList<ContextObjectType> AllowedTypes
        {
            get { return _allowedTypes.AsReadOnly(); }
        }

        /// <summary>The chosen object; setting it also sets ContextObjectID.</summary>
        public IContextObject ContextObject
        {
            get { return _contextObject; }
            set
            {
                _contextObject = value;
                _contextObjectID = value == null ? ContextObjectID.Empty : value.ID;
            }
        }

        /// <summary>The id of the chosen object (read from XML before the object itself is found).</summary>
        public ContextObjectID ContextObjectID
        {
            get { return _contextObjectID; }
        }

        public override string Value
        {
            get { return _contextObjectID == ContextObjectID.Empty ? String.Empty : _contextObjectID.ToString(); }
        }

        protected void SetAllowedTypes(List<ContextObjectType> types)
        {
            _allowedTypes.Clear();
            _allowedTypes.AddRange(types);
        }

        public override void GetErrorInfo(ref List<ErrorInfo> errors, bool fromInputs)
        {
            if (errors == null)
            {
                errors = new List<ErrorInfo>();
            }
            if (_contextObjectID == ContextObjectID.Empty)
            {
                errors.Add(new ErrorInfo(ValueErrorFlags.Value, Strings.ACTIONS_ERROR_CONTEXTOBJECTMISSING));
            }
            else if (!_allowedTypes.Contains(_contextObjectID.Type))
            {
                errors.Add(new ErrorInfo(ValueErrorFlags.Value, Strings.ACTIONS_ERROR_PARAMETER_VALUENOTVALID));
            }
        }

        public override void WriteXml(XmlBuilder builder, bool fromInputs)
        {
            builder.BeginElement<ParameterTypes>(XmlText.This, XmlText.ParmType, Type);
            builder.AddElement<ContextObjectID>(XmlText.ContextObject, _contextObjectID == ContextObjectID.Empty ? null : _contextObjectID);
            WriteXmlInt(builder);
            builder.EndElement();
        }

        public override void ReadXml(XmlLoader loader, bool fromInputs)
        {
            ContextObjectID id;
            _contextObject = null;
            _contextObjectID = loader.ReadElement<ContextObjectID>(XmlText.ContextObject, out id) && id != null ? id : ContextObjectID.Empty;
            ReadXmlInt(loader);
        }

        protected abstract void WriteXmlInt(XmlBuilder builder);
        protected abstract void ReadXmlInt(XmlLoader loader);

        /// <summary>Equal when both name the same context object.</summary>
        public override bool Equals(object obj)
        {
            ContextObjectParameterBase other = obj as ContextObjectParameterBase;
            if (other == null)
            {
                return false;
            }
            return _contextObjectID == other._contextObjectID;
        }

        public override int GetHashCode()
        {
            return _contextObjectID == null ? 0 : _contextObjectID.GetHashCode();
        }
    }
}
