using System;
using System.Windows.Forms;

namespace Torvodex.Reporting.Forms.InsertElements
{
    /// <summary>
    /// Asks how elements are inserted: across, down, as a subset definition or as the object's
    /// name, and in which name format. The choice is left in Tag as a Data.
    /// </summary>
    public class InsertElementsForm : Form
    {
        public enum OutputType
        {
            Horizontal,
            Vertical,
            SubsetDefinition,
            ObjectName
        }

        public enum OutputFormat
        {
            Caption,
            UniqueName,
            Name,
            Attribute
        }

        /// <summary>The chosen layout and format; AttributeIndex picks the attribute for OutputFormat.Attribute.</summary>
        public class Data
        {
            public OutputType OutputType { get; set; }
            public OutputFormat OutputFormat { get; set; }
            public int AttributeIndex { get; set; }
        }

        private readonly InsertElementsInfo info;
        private readonly ComboBox cbType = new ComboBox();
        private readonly ComboBox cbFormat = new ComboBox();
        private readonly Button btnOK = new Button();
        private readonly Button btnCancel = new Button();

        public InsertElementsForm(InsertElementsInfo info)
        {
            this.info = info;
            Text = Resources.Strings.InsertElements_Caption;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            ClientSize = new System.Drawing.Size(300, 110);

            cbType.DropDownStyle = ComboBoxStyle.DropDownList;
            cbType.SetBounds(10, 10, 280, 21);
            cbType.Items.Add(new Choice<OutputType>(OutputType.Horizontal, Resources.Strings.InsertElements_Horizontal));
            if (info.DirectionOptionEnabled)
            {
                cbType.Items.Add(new Choice<OutputType>(OutputType.Vertical, Resources.Strings.InsertElements_Vertical));
                cbType.Items.Add(new Choice<OutputType>(OutputType.SubsetDefinition, Resources.Strings.InsertElements_SubsetDefinition));
            }
            if (info.InsertNameOptionEnabled)
            {
                cbType.Items.Add(new Choice<OutputType>(OutputType.ObjectName, Resources.Strings.InsertElements_ObjectName));
            }
            cbType.SelectedIndex = 0;

            cbFormat.DropDownStyle = ComboBoxStyle.DropDownList;
            cbFormat.SetBounds(10, 40, 280, 21);
            cbFormat.Items.Add(new Choice<int>(-1, Resources.Strings.InsertElements_Caption_Format));
            cbFormat.Items.Add(new Choice<int>(-2, Resources.Strings.InsertElements_UniqueName_Format));
            if (info.Attributes != null)
            {
                for (int i = 0; i < info.Attributes.Length; i++)
                {
                    cbFormat.Items.Add(new Choice<int>(i, info.Attributes[i]));
                }
            }
            cbFormat.SelectedIndex = 0;

            btnOK.Text = Resources.Strings.Common_OK;
            btnOK.DialogResult = DialogResult.OK;
            btnOK.SetBounds(130, 75, 75, 23);
            btnCancel.Text = Resources.Strings.Common_Cancel;
            btnCancel.DialogResult = DialogResult.Cancel;
            btnCancel.SetBounds(215, 75, 75, 23);
            AcceptButton = btnOK;
            CancelButton = btnCancel;
            Controls.AddRange(new Control[] { cbType, cbFormat, btnOK, btnCancel });

            cbType.SelectedIndexChanged += OnChoiceChanged;
            cbFormat.SelectedIndexChanged += OnChoiceChanged;
            OnChoiceChanged(this, EventArgs.Empty);
        }

        private void OnChoiceChanged(object sender, EventArgs e)
        {
            Data data = new Data();
            data.OutputType = ((Choice<OutputType>)cbType.SelectedItem).Value;
            int format = ((Choice<int>)cbFormat.SelectedItem).Value;
            data.OutputFormat = format == -1 ? OutputFormat.Caption : format == -2 ? OutputFormat.UniqueName : OutputFormat.Attribute;
            data.AttributeIndex = format < 0 ? 0 : format;
            Tag = data;
        }

        private sealed class Choice<T>
        {
            public Choice(T value, string caption)
            {
                Value = value;
                Caption = caption;
            }

            public T Value { get; private set; }
            public string Caption { get; private set; }

            public override string ToString()
            {
                return Caption;
            }
        }
    }
}
