using System;
using System.Collections.Generic;
using Torvodex.onVision.SpreadsheetDialogs.Resources;
using Torvodex.Reporting.Common;

namespace Torvodex.onVision.SpreadsheetDialogs.Actions
{
    /// <summary>
    /// Specifies the action parameter for selecting export action export type.
    /// </summary>
    public class ExportTypeParameter : ActionParameter, IComboBoxParameter
    {
        /// <summary>
        /// Undefined until set, and GetErrorInfo reports Undefined as invalid.
        /// </summary>
        ExportType _exportType;

        /// <summary>
        /// Initializes a new instance of this class.
        /// </summary>
        /// <param name="action"></param>
        public ExportTypeParameter(IAction action)
            : base(action)
        {
            _exportType = ExportType.Undefined;
        }

        /// <summary>
        /// Gets parameter action type.
        /// </summary>
        public override string Name
        {
            get
            {
                return Strings.ACTIONS_PARAMETER_NAME_EXPORTTYPE;
            }
        }

        /// <summary>
        /// Gets or set export type.
        /// </summary>
        public ExportType ExportType
        {
            get
            {
                return _exportType;
            }
            set
            {
                if (_exportType != value)
                {
                    _exportType = value;
                    // Changing the export type may also change the file extension parameter of the
                    // same action.
                    SetCorespondingFileExtension();
                }
            }
        }

        private void SetCorespondingFileExtension()
        {
            if (_exportType == ExportType.Undefined)
                return;

            FileExtensionParameter fileExt = Action.GetSetting(ParameterTypes.FileExtension) as FileExtensionParameter;
            if (fileExt == null)
                return;

            // A custom extension typed by the user is kept; only one of the three predefined
            // extensions is replaced.
            if (!IsOneOfPredefinedFileExtension(fileExt.Text))
                return;

            switch (_exportType)
            {
                default:
                    break;

                // Both Excel types export to the XML extension.
                case ExportType.Excel:
                    fileExt.Text = FileExtensionParameter.XML;
                    break;

                case ExportType.ExcelPrintOut:
                    fileExt.Text = FileExtensionParameter.XML;
                    break;

                case ExportType.Html:
                    fileExt.Text = FileExtensionParameter.HTML;
                    break;

                case ExportType.Pdf:
                    fileExt.Text = FileExtensionParameter.PDF;
                    break;
            }
        }

        private bool IsOneOfPredefinedFileExtension(string fileExtension)
        {
            if (String.Compare(fileExtension, FileExtensionParameter.HTML, true) == 0)
                return true;
            if (String.Compare(fileExtension, FileExtensionParameter.XML, true) == 0)
                return true;
            if (String.Compare(fileExtension, FileExtensionParameter.PDF, true) == 0)
                return true;
            return false;
        }
        #region Unused

        /// <summary>
        /// not in use
        /// </summary>
        public override string Value
        {
            get
            {
                return null;
            }
        }
        #endregion Unused

        /// <summary>
        /// Gets parameter type.
        /// </summary>
        public override ParameterTypes Type
        {
            get
            {
                return ParameterTypes.ExportType;
            }
        }

        /// <summary>
        /// Checks action parameter settings and reports wasy something is wrong, what error is, 
        /// which column and parameter does it affect.
        /// </summary>
        /// <param name="errors"></param>
        /// <param name="fromInputs"></param>
        public override void GetErrorInfo(ref List<ErrorInfo> errors, bool fromInputs)
        {
            if (errors == null)
            {
                errors = new List<ErrorInfo>();
            }
            if (_exportType == ExportType.Undefined)
            {
                errors.Add(new ErrorInfo(ValueErrorFlags.Name, Strings.ACTIONS_ERROR_PARAMETER_VALUENOTVALID));
            }
        }

        private static List<ComboBoxData> _comboExportTypes;

        /// <summary>
        /// Gets values of possible drop-down items for a combo box.
        /// </summary>
        /// <returns>combobox items</returns>
        public List<ComboBoxData> ComboValues()
        {
            // Built once and shared by all instances, so the text stays in the language that was
            // active on first call.
            if (_comboExportTypes == null)
            {
                _comboExportTypes = new List<ComboBoxData>(3);
                _comboExportTypes.Add(new ComboBoxData(Strings.ACTIONS_EXPORTTYPE_HTML, 0));
                _comboExportTypes.Add(new ComboBoxData(Strings.ACTIONS_EXPORTTYPE_PDF, 1));
                _comboExportTypes.Add(new ComboBoxData(Strings.ACTIONS_EXPORTTYPE_EXCEL, 2));
                _comboExportTypes.Add(new ComboBoxData(Strings.ACTIONS_EXPORTTYPE_EXCELPRINTOUT, 3));
            }
            return _comboExportTypes;
        }

        /// <summary>
        /// Gets or sets selected value.
        /// </summary>
        public int ComboSelection
        {
            // Combo index is the enum value minus 1, so the ExportType values are assumed to
            // follow Undefined in the same order as the combo items; Undefined shows as index 0.
            get
            {
                if (ExportType == ExportType.Undefined)
                    return 0;
                else
                    return (int)ExportType - 1;
            }
            set
            {
                // Setting goes through the ExportType property, so the file extension update also
                // happens here.
                ExportType = (ExportType)(value + 1);
            }
        }

        /// <summary>
        /// Writes XML content to specified builder.
        /// </summary>
        /// <param name="builder">builder</param>
        /// <param name="fromInputs">specifies from output or input page</param>
        public override void WriteXml(XmlBuilder builder, bool fromInputs)
        {
            builder.BeginElement<ParameterTypes>(XmlText.This, XmlText.ParmType, Type);
            builder.BeginElement<ExportType>(XmlText.Value, _exportType);
            builder.EndElement();
            builder.EndElement();
        }

        /// <summary>
        /// Loads parameter settings from specified loader.
        /// </summary>
        /// <param name="loader">loader</param>
        /// <param name="fromInputs">specifies from output or input page</param>
        public override void ReadXml(XmlLoader loader, bool fromInputs)
        {
            ExportType et;
            loader.ReadElement<ExportType>(XmlText.Value, out et);
            // Assigned through the property, so loading can also rewrite the file extension.
            ExportType = et;
        }
    }
}
