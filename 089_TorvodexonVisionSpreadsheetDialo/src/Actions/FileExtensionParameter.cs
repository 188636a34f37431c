/*
 * Holds the extension of the file an export action writes, as free text inside an action
 * parameter. The Text setter turns null into an empty string, so Value, validation and XML writing
 * never see null. GetErrorInfo reports a blank extension, and the XML methods store the text in a
 * value element nested in the parameter element.
 */
using System;
using System.Collections.Generic;
using Torvodex.onVision.SpreadsheetDialogs.Resources;
using Torvodex.Reporting.Common;

namespace Torvodex.onVision.SpreadsheetDialogs.Actions
{
    /// <summary>
    /// Format an export action writes; the combo box shows them in this order after Undefined.
    /// </summary>
    public enum ExportType
    {
        Undefined = 0,
        Html = 1,
        Pdf = 2,
        Excel = 3,
        ExcelPrintOut = 4
    }

    /// <summary>
    /// The extension of the file an export action writes; free text, preset to the export type's
    /// extension.
    /// </summary>
    public class FileExtensionParameter : ActionParameter
    {
        public const string HTML = "html";
        public const string PDF = "pdf";
        public const string XML = "xml";

        private string _text = String.Empty;

        public FileExtensionParameter(IAction action)
            : base(action)
        {
        }

        public string Text
        {
            get { return _text; }
            // Null becomes empty, so the Trim() call in GetErrorInfo can never throw.
            set { _text = value ?? String.Empty; }
        }

        public override string Name
        {
            get { return Strings.ACTIONS_PARAMETER_NAME_FILEEXTENSION; }
        }

        public override string Value
        {
            get { return _text; }
        }

        public override ParameterTypes Type
        {
            get { return ParameterTypes.FileExtension; }
        }

        public override void GetErrorInfo(ref List<ErrorInfo> errors, bool fromInputs)
        {
            if (errors == null)
            {
                errors = new List<ErrorInfo>();
            }
            // Whitespace counts as blank: "  " trims to length 0 and adds an error. The list is
            // created when the caller passed null and goes back to it through ref.
            if (_text.Trim().Length == 0)
            {
                errors.Add(new ErrorInfo(ValueErrorFlags.Value, Strings.ACTIONS_ERROR_PARAMETER_VALUENOTVALID));
            }
        }

        public override void WriteXml(XmlBuilder builder, bool fromInputs)
        {
            builder.BeginElement<ParameterTypes>(XmlText.This, XmlText.ParmType, Type);
            builder.BeginElement<string>(XmlText.Value, _text);
            // The first EndElement closes the value element and the second closes the outer
            // parameter element, so the value is written nested inside the parameter.
            builder.EndElement();
            builder.EndElement();
        }

        public override void ReadXml(XmlLoader loader, bool fromInputs)
        {
            string text;
            // When no value element is read, Text keeps its current value. A null value that is
            // read becomes empty through the setter.
            if (loader.ReadElement<string>(XmlText.Value, out text))
                Text = text;
        }
    }
}
