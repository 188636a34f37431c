using System;
using System.Windows.Forms;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.ObjectModel.onVision;

namespace Torvodex.Reporting.Controls
{
    /// <summary>What a report-book editor page is opened for.</summary>
    [Flags]
    public enum ReportBookEditorMode
    {
        Definition = 0x1,
        Print = 0x2,
        Export = 0x4,
        SingleReport = 0x8,
        ReadOnly = 0x10
    }

    /// <summary>
    /// A page of the report-book editor: it builds itself (Initialize) when made for a connection and
    /// mode, loads, validates and saves its content, and tracks edited fields.
    /// </summary>
    public class BaseControl : UserControl
    {
        private readonly ReportBookEditorMode mode;

        public BaseControl()
        {
        }

        public BaseControl(IApplicationConnection connection, ReportBookEditorMode mode)
        {
            Connection = connection;
            this.mode = mode;
            ReadOnly = (mode & ReportBookEditorMode.ReadOnly) != 0;
            Initialize();
            SinkFieldChangedEvents();
        }

        /// <summary>Raised when a field of the page was edited.</summary>
        public event EventHandler ValueFieldChanged;

        public IApplicationConnection Connection { get; private set; }

        /// <summary>The book the page edits (set by the editor before LoadContent).</summary>
        public IBook ReportBook { get; set; }

        public bool ReadOnly { get; set; }

        /// <summary>Whether a field was edited since the content was loaded or saved.</summary>
        public bool IsDirty { get; private set; }

        public bool ForExportTask
        {
            get { return (mode & ReportBookEditorMode.Export) != 0; }
        }

        public bool ForPrintTask
        {
            get { return (mode & ReportBookEditorMode.Print) != 0; }
        }

        public bool IsSingleReportMode
        {
            get { return (mode & ReportBookEditorMode.SingleReport) != 0; }
        }

        public bool IsDefinitionMode
        {
            get { return (mode & ReportBookEditorMode.Definition) != 0; }
        }

        protected virtual string PageCaption { get { return string.Empty; } }

        protected virtual string PageTitle { get { return string.Empty; } }

        protected virtual string PageDescription { get { return string.Empty; } }

        protected virtual HelpIDs HelpContext { get { return HelpIDs.None; } }

        protected virtual void Initialize()
        {
        }

        protected virtual void LoadContent()
        {
        }

        protected virtual void UpdateContent()
        {
        }

        protected virtual bool ValidateContent()
        {
            return true;
        }

        protected virtual void ClearCustomErrors()
        {
        }

        protected virtual void ClearError(object editedField)
        {
        }

        protected virtual bool SaveContent(bool fullSave)
        {
            return true;
        }

        protected virtual void ClearContent()
        {
        }

        protected virtual void SinkFieldChangedEvents()
        {
        }

        protected virtual void ApplyMode()
        {
        }

        /// <summary>Loads the book into the page and applies the mode.</summary>
        public void Load(IBook book)
        {
            ReportBook = book;
            ClearContent();
            LoadContent();
            ApplyMode();
            IsDirty = false;
        }

        /// <summary>Validates and saves the page; false (nothing saved) where its content is not valid.</summary>
        public bool Save(bool fullSave)
        {
            ClearCustomErrors();
            UpdateContent();
            if (!ValidateContent() || !SaveContent(fullSave))
            {
                return false;
            }
            IsDirty = false;
            return true;
        }

        /// <summary>An edited field: its error goes and the page is dirty.</summary>
        protected void OnValueFieldChanged(object sender, EventArgs e)
        {
            ClearError(sender);
            IsDirty = true;
            if (ValueFieldChanged != null)
            {
                ValueFieldChanged(this, e);
            }
        }
    }

    /// <summary>
    /// The parameters (report object ranges) of one book report: whether each is visible, editable,
    /// drives bursting or splits the result. Edits are kept until Save.
    /// </summary>
    public class ReportObjectsRanges : UserControl
    {
        private readonly IApplicationConnection connection;
        private readonly BaseControl owner;
        private readonly ListView list = new ListView();
        private IBookReport bookReport;

        public ReportObjectsRanges(IApplicationConnection connection, bool definitionMode, BaseControl owner)
        {
            this.connection = connection;
            this.owner = owner;
            DefinitionMode = definitionMode;
            AllowEdit = true;
            list.Dock = DockStyle.Fill;
            list.View = View.Details;
            list.CheckBoxes = true;
            list.Columns.Add(Torvodex.Reporting.Forms.Resources.Strings.ReportObjectsRanges_Object, 200);
            list.Columns.Add(Torvodex.Reporting.Forms.Resources.Strings.ReportObjectsRanges_Range, 200);
            list.ItemChecked += OnItemChecked;
            Controls.Add(list);
        }

        public event EventHandler GotDirty;

        public bool AllowEdit { get; set; }

        public bool DefinitionMode { get; set; }

        /// <summary>The book report shown; setting it lists its parameters.</summary>
        public IBookReport BookReport
        {
            get { return bookReport; }
            set
            {
                bookReport = value;
                Fill();
            }
        }

        private bool filling;

        private void Fill()
        {
            filling = true;
            list.Items.Clear();
            if (bookReport != null && bookReport.Parameters != null)
            {
                int index = 0;
                foreach (IBookReportParameter parameter in bookReport.Parameters)
                {
                    ListViewItem item = list.Items.Add((++index).ToString());
                    item.Tag = parameter;
                    item.SubItems.Add(parameter.SelectionMode.ToString());
                    item.Checked = parameter.IsVisible;
                }
            }
            filling = false;
        }

        /// <summary>A parameter shown or hidden by its check box.</summary>
        private void OnItemChecked(object sender, ItemCheckedEventArgs e)
        {
            if (filling)
                return;
            if (!AllowEdit)
            {
                filling = true;
                e.Item.Checked = !e.Item.Checked;
                filling = false;
                return;
            }
            if (GotDirty != null)
                GotDirty(this, EventArgs.Empty);
        }

        public void Clear()
        {
            bookReport = null;
            list.Items.Clear();
        }

        /// <summary>Writes the shown choices back to the parameters of the book report.</summary>
        public void Save()
        {
            foreach (ListViewItem item in list.Items)
            {
                IBookReportParameter parameter = item.Tag as IBookReportParameter;
                if (parameter != null)
                    parameter.IsVisible = item.Checked;
            }
        }

        /// <summary>The book report's type changed (e.g. to or from a burst report): the parameters are shown again.</summary>
        public void ResetBookReportType()
        {
            Fill();
        }
    }
}
