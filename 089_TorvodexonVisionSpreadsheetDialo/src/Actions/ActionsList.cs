using System;
using System.Collections;
using System.Collections.Generic;
using Torvodex.Reporting.Base;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.ObjectModel.onVision;

namespace Torvodex.onVision.SpreadsheetDialogs.Actions
{
    /// <summary>
    /// Kind of an action; the ACTIONTYPE_ values are those of the spreadsheet engine (090 maps them).
    /// </summary>
    public enum ActionTypes
    {
        ACTIONTYPE_NONE,
        ACTIONTYPE_DATASET,
        ACTIONTYPE_FORMULA,
        ACTIONTYPE_SCRIPT,
        ACTIONTYPE_REPORT,
        ACTIONTYPE_IMAGEFILE,
        ACTIONTYPE_MACRO,
        ACTIONTYPE_FORMAT,
        ACTIONTYPE_WEBMENU,
        Jump
    }

    /// <summary>
    /// What an action list belongs to; the ACTIONHOLDER_ values are those of the spreadsheet engine.
    /// </summary>
    public enum ActionHolders
    {
        ACTIONHOLDER_NONE,
        ACTIONHOLDER_OUTSIDE,
        ACTIONHOLDER_DIMENSION,
        ACTIONHOLDER_WRRANGE,
        ACTIONHOLDER_JOIN,
        Button
    }

    /// <summary>
    /// An action of a cell or drawing object: its kind, the report it works on and its parameters.
    /// </summary>
    public interface IAction
    {
        ActionTypes Type { get; }
        IReportBase Report { get; }
        IList<ActionParameter> Settings { get; }
        /// <summary>The parameter of that type, or null where the action holds none.</summary>
        ActionParameter GetSetting(ParameterTypes type);
        void GetErrorInfo(ref List<ErrorInfo> errors, bool fromInputs);
    }

    /// <summary>
    /// The action that ActionsList.CreateAction makes.
    /// </summary>
    public class SpreadsheetAction : IAction
    {
        private readonly ActionTypes _type;
        private readonly IReportBase _report;
        private readonly List<ActionParameter> _settings = new List<ActionParameter>();

        public SpreadsheetAction(ActionTypes type, IReportBase report)
        {
            _type = type;
            _report = report;
        }

        public ActionTypes Type
        {
            get { return _type; }
        }

        public IReportBase Report
        {
            get { return _report; }
        }

        public IList<ActionParameter> Settings
        {
            get { return _settings; }
        }

        public ActionParameter GetSetting(ParameterTypes type)
        {
            return _settings.Find(p => p.Type == type);
        }

        public void GetErrorInfo(ref List<ErrorInfo> errors, bool fromInputs)
        {
            foreach (ActionParameter p in _settings)
                p.GetErrorInfo(ref errors, fromInputs);
        }

        public override string ToString()
        {
            return _report == null ? _type.ToString() : _type + ": " + _report.Name;
        }
    }

    /// <summary>
    /// The actions of one holder (a cell, a button …) in one engine.
    /// </summary>
    public class ActionsList : IEnumerable<IAction>
    {
        private readonly IApplicationConnection _connection;
        private readonly EngineContextID _engineContext;
        private readonly ActionHolders _holder;
        private readonly List<IAction> _actions = new List<IAction>();

        public ActionsList(IApplicationConnection connection, EngineContextID engineContext, ActionHolders holder)
        {
            _connection = connection;
            _engineContext = engineContext;
            _holder = holder;
        }

        public IApplicationConnection Connection
        {
            get { return _connection; }
        }

        public EngineContextID EngineContext
        {
            get { return _engineContext; }
        }

        public ActionHolders Holder
        {
            get { return _holder; }
        }

        public int CellColumn { get; set; }
        public int CellRow { get; set; }
        public bool IsModified { get; set; }

        public int Count
        {
            get { return _actions.Count; }
        }

        public IAction this[int index]
        {
            get { return _actions[index]; }
        }

        public IAction CreateAction(ActionTypes type, IReportBase report)
        {
            return new SpreadsheetAction(type, report);
        }

        public void AddAction(IAction action)
        {
            _actions.Add(action);
            IsModified = true;
        }

        public bool RemoveAction(IAction action)
        {
            if (!_actions.Remove(action))
                return false;
            IsModified = true;
            return true;
        }

        public IEnumerator<IAction> GetEnumerator()
        {
            return _actions.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }
}
