using System;
using System.Collections.Generic;
using Torvodex.onVision.SpreadsheetDialogs.Resources;
using Torvodex.Reporting.Common;

namespace Torvodex.onVision.SpreadsheetDialogs.Actions
{
    /// <summary>
    /// Specifies the action parameter for handling boolean values.
    /// </summary>
    public abstract class BoolParameter : ActionParameter, IComboBoxParameter
    {
        /// <summary>
        /// Holds a yes/no setting shown as a two-item combo box and saved as XML; subclasses set
        /// the name and type.
        /// </summary>
        string _name;
        bool _bool;

        /// <summary>
        /// Initializes a new inctance of the BoolParameter parameter..
        /// </summary>
        /// <param name="action">action</param>
        public BoolParameter(IAction action)
            : base(action)
        {
            _bool = false;
        }

        /// <summary>
        /// Sets the name.
        /// </summary>
        /// <param name="name">name</param>
        protected void SetName(string name)
        {
            _name = name;
        }

        /// <summary>
        /// Gets parameter action type.
        /// </summary>
        public override string Name
        {
            get
            {
                return _name;
            }
        }

        /// <summary>
        /// Gets parameter action type. Sets not allowed.
        /// </summary>
        public override string Value
        {
            get
            {
                if (_bool)
                    return Strings.TEXT_YES;
                else
                    return Strings.TEXT_NO;
            }
        }

        /// <summary>
        /// Gets parameter action type.
        /// </summary>
        public override ParameterTypes Type
        {
            get
            {
                return ParameterTypes.Bool;
            }
        }

        /// <summary>
        /// Shared by all subclasses, so every yes/no parameter shows the same two items.
        /// </summary>
        private static List<ComboBoxData> _comboTexts;

        /// <summary>
        /// Gets values of possible drop-down items for a combo box.
        /// </summary>
        /// <returns>combobox items</returns>
        public List<ComboBoxData> ComboValues()
        {
            if (_comboTexts == null)
            {
                _comboTexts = new List<ComboBoxData>(2);
                _comboTexts.Add(new ComboBoxData(Strings.TEXT_YES, 0));
                _comboTexts.Add(new ComboBoxData(Strings.TEXT_NO, 1));
            }
            return _comboTexts;
        }

        /// <summary>
        /// Gets or sets selected value.
        /// </summary>
        public int ComboSelection
        {
            // Index 0 means Yes and 1 means No, the reverse of the usual false/true order.
            get
            {
                if (Bool)
                    return 0;
                else
                    return 1;
            }
            set
            {
                // Any value other than 0 counts as No.
                Bool = (value == 0);
            }
        }


        /// <summary>
        /// Gets or sets the bool.
        /// </summary>
        public bool Bool
        {
            get
            {
                return _bool;
            }
            set
            {
                _bool = value;
            }
        }

        /// <summary>
        /// No error validation.
        /// </summary>
        /// <param name="errors"></param>
        /// <param name="fromInputs"></param>
        public override void GetErrorInfo(ref List<ErrorInfo> errors, bool fromInputs)
        {
        }

        /// <summary>
        /// Writes XML content to specified builder.
        /// </summary>
        /// <param name="builder">builder</param>
        /// <param name="fromInputs">specifies from output or input page</param>
        public override void WriteXml(XmlBuilder builder, bool fromInputs)
        {
            builder.BeginElement<ParameterTypes>(XmlText.This, XmlText.ParmType, Type);
            builder.BeginElement<bool>(XmlText.Value, _bool);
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
            // Reads straight into the field, without going through the Bool setter.
            loader.ReadElement<bool>(XmlText.Value, out _bool);
        }

    }
}
