using System;
using System.Collections.Generic;
using Torvodex.Reporting.Common;

namespace Torvodex.onVision.SpreadsheetDialogs.Actions
{
    /// <summary>
    /// Kind of an action parameter; also the key under which an action holds it (IAction.GetSetting).
    /// </summary>
    public enum ParameterTypes
    {
        Bool,
        ShowPrintSettings,
        ShowScrollbars,
        ExportType,
        FileExtension,
        GlobalList,
        Variable
    }

    /// <summary>
    /// Which part of a parameter an error concerns.
    /// </summary>
    [Flags]
    public enum ValueErrorFlags
    {
        None = 0,
        Name = 1,
        Value = 2
    }

    /// <summary>
    /// Which members of an ActionEventArgs its constructor set.
    /// </summary>
    [Flags]
    public enum ActionEventArgsMembers
    {
        None = 0,
        Node = 1,
        ColumnID = 2,
        NewValue = 4,
        Recursive = 8
    }

    /// <summary>
    /// An error found in a parameter: the part it concerns and the message shown for it.
    /// </summary>
    public class ErrorInfo
    {
        private readonly ValueErrorFlags _flags;
        private readonly string _message;

        public ErrorInfo(ValueErrorFlags flags, string message)
        {
            _flags = flags;
            _message = message;
        }

        public ValueErrorFlags Flags
        {
            get { return _flags; }
        }

        public string Message
        {
            get { return _message; }
        }
    }

    /// <summary>
    /// One drop-down item of a parameter shown as a combo box.
    /// </summary>
    public class ComboBoxData
    {
        private readonly string _text;
        private readonly int _value;

        public ComboBoxData(string text, int value)
        {
            _text = text;
            _value = value;
        }

        public string Text
        {
            get { return _text; }
        }

        public int Value
        {
            get { return _value; }
        }

        public override string ToString()
        {
            return _text;
        }
    }

    /// <summary>
    /// A parameter whose value is chosen from a fixed list in a combo box.
    /// </summary>
    public interface IComboBoxParameter
    {
        List<ComboBoxData> ComboValues();
        int ComboSelection { get; set; }
    }

    /// <summary>
    /// The element and attribute names of the actions' XML.
    /// </summary>
    internal static class XmlText
    {
        public const string This = "Parameter";
        public const string ParmType = "Type";
        public const string Value = "Value";
        public const string ContextObject = "ContextObject";
    }

    /// <summary>
    /// A setting of an action (export type, file extension, variable …), shown as one row of the
    /// action definition and saved as XML with its action.
    /// </summary>
    public abstract class ActionParameter
    {
        private readonly IAction _action;

        protected ActionParameter(IAction action)
        {
            _action = action;
        }

        /// <summary>The action that holds this parameter.</summary>
        public IAction Action
        {
            get { return _action; }
        }

        public abstract string Name { get; }
        public abstract string Value { get; }
        public abstract ParameterTypes Type { get; }

        /// <summary>Adds the errors of the parameter's current value to errors (created where null).</summary>
        public abstract void GetErrorInfo(ref List<ErrorInfo> errors, bool fromInputs);

        public abstract void WriteXml(XmlBuilder builder, bool fromInputs);
        public abstract void ReadXml(XmlLoader loader, bool fromInputs);
    }
}
