/*
 * A Windows Forms dialog that shows one row per error and the selected row's stack trace in a
 * collapsible text box, and can save every row to a text file. Setting Exception walks an ordinary
 * exception's InnerException chain into rows through SetException, or sends a SoapException to be
 * parsed from its Detail XML. OnLoad records the details box's designed height and its offset from
 * the OK button, then collapses it. ShowDetails uses those recorded values to grow or shrink the
 * form. OnSave and SaveErrorsToFile write a header and then one block per row, reading each row's
 * ExceptionDetail properties.
 */
using System;

#pragma warning disable 1591

namespace LansaRio.Common.Util.Error
{
    /// <summary>
    /// Summary description for ErrorsDisplayForm.
    /// </summary>
    internal class InternalUtilErrorDisplayForm : System.Windows.Forms.Form
    {
        /// <summary>
        /// Resource keys for the two file-type descriptions in the save dialog's filter; the
        /// lookups at the end of the class fall back to fixed English text.
        /// </summary>
        private const string TEXT_FILE_DESC_KEY = "TextFileDescription";
        private const string ALL_FILE_DESC_KEY = "AllFileDescription";

        /// <summary>
        /// Optional name, used as the window title when TitleText was not set and as a prefix to
        /// the saved report's heading.
        /// </summary>
        private string _applicationName;

        /// <summary>
        /// Set by TitleText so that OnLoad does not replace an explicit title with ApplicationName.
        /// </summary>
        private bool _titleSet = false;

        private System.Windows.Forms.ListView _lvErrorStack;
        private System.Windows.Forms.Button _btnOK;
        private System.Windows.Forms.TextBox _tbErrorDetails;
        private System.Windows.Forms.ColumnHeader _chMessage;
        private System.Windows.Forms.Button _btnDetails;
        private System.Windows.Forms.ImageList _imageList;
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.ColumnHeader _chId;
        private System.Windows.Forms.Label _lblSummary;
        /// <summary>
        /// Height of the details box, captured at load and again on every collapse; expanding adds
        /// it back to the form height.
        /// </summary>
        private int _errordetailsHeight;
        private System.Windows.Forms.Button _btnSaveDetails;
        /// <summary>
        /// Vertical distance from the OK button's top to the details box's top in the designed
        /// layout, used to place the box again when expanding.
        /// </summary>
        private int _detailsOffsetFromOK;

        /// <summary>
        /// Initializes a new instance of the <see cref="InternalUtilErrorDisplayForm"/> class.
        /// </summary>
        /// <param name="ex">The exception.</param>
        public InternalUtilErrorDisplayForm(System.Exception ex)
        {
            // Must run before Exception is assigned, because the setter fills _lvErrorStack.
            InitializeComponent();
            Exception = ex;
        }

        /// <summary>
        /// Cleans up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Disposing the container also disposes the image list, which was created with it.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The exception
        /// </summary>
        public System.Exception Exception
        {
            set
            {
                // Checked first because a SoapException is also an Exception; it takes the
                // Detail-parsing path instead of the chain walk. A null value changes nothing, so
                // the list stays as it was.
                if (value is System.Web.Services.Protocols.SoapException)
                {
                    SoapException = (System.Web.Services.Protocols.SoapException)value;
                }
                else if (value != null)
                {
                    // Collects outermost first: A wrapping B wrapping C gives rows A, B, C.
                    System.Collections.ArrayList exceptions = new System.Collections.ArrayList();
                    for (System.Exception ex = value; ex != null; ex = ex.InnerException)
                        exceptions.Add(ex);

                    SetException(exceptions);
                }
            }
        }

        /// <summary>
        /// Name of the application
        /// </summary>
        public string ApplicationName
        {
            get { return _applicationName; }
            set { _applicationName = value; }
        }

        /// <summary>
        /// Title of the form
        /// </summary>
        public string TitleText
        {
            get { return this.Text; }
            set { this.Text = value; _titleSet = true; }
        }

        /// <summary>
        /// Summary text
        /// </summary>
        public string SummaryText
        {
            get { return _lblSummary.Text; }
            set { _lblSummary.Text = value; }
        }

        /// <summary>
        /// Initializes the component.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(InternalUtilErrorDisplayForm));
            this._lvErrorStack = new System.Windows.Forms.ListView();
            this._chId = new System.Windows.Forms.ColumnHeader();
            this._chMessage = new System.Windows.Forms.ColumnHeader();
            this._btnOK = new System.Windows.Forms.Button();
            this._lblSummary = new System.Windows.Forms.Label();
            this._tbErrorDetails = new System.Windows.Forms.TextBox();
            this._btnDetails = new System.Windows.Forms.Button();
            this._imageList = new System.Windows.Forms.ImageList(this.components);
            this._btnSaveDetails = new System.Windows.Forms.Button();
            this.SuspendLayout();

            this._lvErrorStack.AccessibleDescription = resources.GetString("_lvErrorStack.AccessibleDescription");
            this._lvErrorStack.AccessibleName = resources.GetString("_lvErrorStack.AccessibleName");
            this._lvErrorStack.Alignment = (System.Windows.Forms.ListViewAlignment)(resources.GetObject("_lvErrorStack.Alignment"));
            this._lvErrorStack.Anchor = (System.Windows.Forms.AnchorStyles)(resources.GetObject("_lvErrorStack.Anchor"));
            this._lvErrorStack.BackgroundImage = (System.Drawing.Image)(resources.GetObject("_lvErrorStack.BackgroundImage"));
            this._lvErrorStack.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] { this._chId, this._chMessage });
            this._lvErrorStack.Dock = (System.Windows.Forms.DockStyle)(resources.GetObject("_lvErrorStack.Dock"));
            this._lvErrorStack.Enabled = (bool)(resources.GetObject("_lvErrorStack.Enabled"));
            this._lvErrorStack.Font = (System.Drawing.Font)(resources.GetObject("_lvErrorStack.Font"));
            this._lvErrorStack.FullRowSelect = true;
            this._lvErrorStack.GridLines = true;
            this._lvErrorStack.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this._lvErrorStack.HideSelection = false;
            this._lvErrorStack.ImeMode = (System.Windows.Forms.ImeMode)(resources.GetObject("_lvErrorStack.ImeMode"));
            this._lvErrorStack.LabelWrap = (bool)(resources.GetObject("_lvErrorStack.LabelWrap"));
            this._lvErrorStack.Location = (System.Drawing.Point)(resources.GetObject("_lvErrorStack.Location"));
            this._lvErrorStack.MultiSelect = false;
            this._lvErrorStack.Name = "_lvErrorStack";
            this._lvErrorStack.RightToLeft = (System.Windows.Forms.RightToLeft)(resources.GetObject("_lvErrorStack.RightToLeft"));
            this._lvErrorStack.Size = (System.Drawing.Size)(resources.GetObject("_lvErrorStack.Size"));
            this._lvErrorStack.TabIndex = (int)(resources.GetObject("_lvErrorStack.TabIndex"));
            this._lvErrorStack.Text = resources.GetString("_lvErrorStack.Text");
            this._lvErrorStack.View = System.Windows.Forms.View.Details;
            this._lvErrorStack.Visible = (bool)(resources.GetObject("_lvErrorStack.Visible"));
            this._lvErrorStack.SelectedIndexChanged += new System.EventHandler(this.ListView_SelectionChange);

            this._chId.Text = resources.GetString("_chId.Text");
            this._chId.TextAlign = (System.Windows.Forms.HorizontalAlignment)(resources.GetObject("_chId.TextAlign"));
            this._chId.Width = (int)(resources.GetObject("_chId.Width"));

            this._chMessage.Text = resources.GetString("_chMessage.Text");
            this._chMessage.TextAlign = (System.Windows.Forms.HorizontalAlignment)(resources.GetObject("_chMessage.TextAlign"));
            this._chMessage.Width = (int)(resources.GetObject("_chMessage.Width"));

            this._btnOK.AccessibleDescription = resources.GetString("_btnOK.AccessibleDescription");
            this._btnOK.AccessibleName = resources.GetString("_btnOK.AccessibleName");
            this._btnOK.Anchor = (System.Windows.Forms.AnchorStyles)(resources.GetObject("_btnOK.Anchor"));
            this._btnOK.BackgroundImage = (System.Drawing.Image)(resources.GetObject("_btnOK.BackgroundImage"));
            this._btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this._btnOK.Dock = (System.Windows.Forms.DockStyle)(resources.GetObject("_btnOK.Dock"));
            this._btnOK.Enabled = (bool)(resources.GetObject("_btnOK.Enabled"));
            this._btnOK.FlatStyle = (System.Windows.Forms.FlatStyle)(resources.GetObject("_btnOK.FlatStyle"));
            this._btnOK.Font = (System.Drawing.Font)(resources.GetObject("_btnOK.Font"));
            this._btnOK.Image = (System.Drawing.Image)(resources.GetObject("_btnOK.Image"));
            this._btnOK.ImageAlign = (System.Drawing.ContentAlignment)(resources.GetObject("_btnOK.ImageAlign"));
            this._btnOK.ImageIndex = (int)(resources.GetObject("_btnOK.ImageIndex"));
            this._btnOK.ImeMode = (System.Windows.Forms.ImeMode)(resources.GetObject("_btnOK.ImeMode"));
            this._btnOK.Location = (System.Drawing.Point)(resources.GetObject("_btnOK.Location"));
            this._btnOK.Name = "_btnOK";
            this._btnOK.RightToLeft = (System.Windows.Forms.RightToLeft)(resources.GetObject("_btnOK.RightToLeft"));
            this._btnOK.Size = (System.Drawing.Size)(resources.GetObject("_btnOK.Size"));
            this._btnOK.TabIndex = (int)(resources.GetObject("_btnOK.TabIndex"));
            this._btnOK.Text = resources.GetString("_btnOK.Text");
            this._btnOK.TextAlign = (System.Drawing.ContentAlignment)(resources.GetObject("_btnOK.TextAlign"));
            this._btnOK.Visible = (bool)(resources.GetObject("_btnOK.Visible"));

            this._lblSummary.AccessibleDescription = resources.GetString("_lblSummary.AccessibleDescription");
            this._lblSummary.AccessibleName = resources.GetString("_lblSummary.AccessibleName");
            this._lblSummary.Anchor = (System.Windows.Forms.AnchorStyles)(resources.GetObject("_lblSummary.Anchor"));
            this._lblSummary.AutoSize = (bool)(resources.GetObject("_lblSummary.AutoSize"));
            this._lblSummary.Dock = (System.Windows.Forms.DockStyle)(resources.GetObject("_lblSummary.Dock"));
            this._lblSummary.Enabled = (bool)(resources.GetObject("_lblSummary.Enabled"));
            this._lblSummary.Font = (System.Drawing.Font)(resources.GetObject("_lblSummary.Font"));
            this._lblSummary.Image = (System.Drawing.Image)(resources.GetObject("_lblSummary.Image"));
            this._lblSummary.ImageAlign = (System.Drawing.ContentAlignment)(resources.GetObject("_lblSummary.ImageAlign"));
            this._lblSummary.ImageIndex = (int)(resources.GetObject("_lblSummary.ImageIndex"));
            this._lblSummary.ImeMode = (System.Windows.Forms.ImeMode)(resources.GetObject("_lblSummary.ImeMode"));
            this._lblSummary.Location = (System.Drawing.Point)(resources.GetObject("_lblSummary.Location"));
            this._lblSummary.Name = "_lblSummary";
            this._lblSummary.RightToLeft = (System.Windows.Forms.RightToLeft)(resources.GetObject("_lblSummary.RightToLeft"));
            this._lblSummary.Size = (System.Drawing.Size)(resources.GetObject("_lblSummary.Size"));
            this._lblSummary.TabIndex = (int)(resources.GetObject("_lblSummary.TabIndex"));
            this._lblSummary.Text = resources.GetString("_lblSummary.Text");
            this._lblSummary.TextAlign = (System.Drawing.ContentAlignment)(resources.GetObject("_lblSummary.TextAlign"));
            this._lblSummary.Visible = (bool)(resources.GetObject("_lblSummary.Visible"));

            this._tbErrorDetails.AcceptsReturn = true;
            this._tbErrorDetails.AccessibleDescription = resources.GetString("_tbErrorDetails.AccessibleDescription");
            this._tbErrorDetails.AccessibleName = resources.GetString("_tbErrorDetails.AccessibleName");
            this._tbErrorDetails.Anchor = (System.Windows.Forms.AnchorStyles)(resources.GetObject("_tbErrorDetails.Anchor"));
            this._tbErrorDetails.AutoSize = (bool)(resources.GetObject("_tbErrorDetails.AutoSize"));
            this._tbErrorDetails.BackgroundImage = (System.Drawing.Image)(resources.GetObject("_tbErrorDetails.BackgroundImage"));
            this._tbErrorDetails.Dock = (System.Windows.Forms.DockStyle)(resources.GetObject("_tbErrorDetails.Dock"));
            this._tbErrorDetails.Enabled = (bool)(resources.GetObject("_tbErrorDetails.Enabled"));
            this._tbErrorDetails.Font = (System.Drawing.Font)(resources.GetObject("_tbErrorDetails.Font"));
            this._tbErrorDetails.ImeMode = (System.Windows.Forms.ImeMode)(resources.GetObject("_tbErrorDetails.ImeMode"));
            this._tbErrorDetails.Location = (System.Drawing.Point)(resources.GetObject("_tbErrorDetails.Location"));
            this._tbErrorDetails.MaxLength = (int)(resources.GetObject("_tbErrorDetails.MaxLength"));
            this._tbErrorDetails.Multiline = (bool)(resources.GetObject("_tbErrorDetails.Multiline"));
            this._tbErrorDetails.Name = "_tbErrorDetails";
            this._tbErrorDetails.PasswordChar = (char)(resources.GetObject("_tbErrorDetails.PasswordChar"));
            this._tbErrorDetails.ReadOnly = true;
            this._tbErrorDetails.RightToLeft = (System.Windows.Forms.RightToLeft)(resources.GetObject("_tbErrorDetails.RightToLeft"));
            this._tbErrorDetails.ScrollBars = (System.Windows.Forms.ScrollBars)(resources.GetObject("_tbErrorDetails.ScrollBars"));
            this._tbErrorDetails.Size = (System.Drawing.Size)(resources.GetObject("_tbErrorDetails.Size"));
            this._tbErrorDetails.TabIndex = (int)(resources.GetObject("_tbErrorDetails.TabIndex"));
            this._tbErrorDetails.Text = resources.GetString("_tbErrorDetails.Text");
            this._tbErrorDetails.TextAlign = (System.Windows.Forms.HorizontalAlignment)(resources.GetObject("_tbErrorDetails.TextAlign"));
            this._tbErrorDetails.Visible = (bool)(resources.GetObject("_tbErrorDetails.Visible"));
            this._tbErrorDetails.WordWrap = (bool)(resources.GetObject("_tbErrorDetails.WordWrap"));

            this._btnDetails.AccessibleDescription = resources.GetString("_btnDetails.AccessibleDescription");
            this._btnDetails.AccessibleName = resources.GetString("_btnDetails.AccessibleName");
            this._btnDetails.Anchor = (System.Windows.Forms.AnchorStyles)(resources.GetObject("_btnDetails.Anchor"));
            this._btnDetails.BackgroundImage = (System.Drawing.Image)(resources.GetObject("_btnDetails.BackgroundImage"));
            this._btnDetails.Dock = (System.Windows.Forms.DockStyle)(resources.GetObject("_btnDetails.Dock"));
            this._btnDetails.Enabled = (bool)(resources.GetObject("_btnDetails.Enabled"));
            this._btnDetails.FlatStyle = (System.Windows.Forms.FlatStyle)(resources.GetObject("_btnDetails.FlatStyle"));
            this._btnDetails.Font = (System.Drawing.Font)(resources.GetObject("_btnDetails.Font"));
            this._btnDetails.Image = (System.Drawing.Image)(resources.GetObject("_btnDetails.Image"));
            this._btnDetails.ImageAlign = (System.Drawing.ContentAlignment)(resources.GetObject("_btnDetails.ImageAlign"));
            this._btnDetails.ImageIndex = (int)(resources.GetObject("_btnDetails.ImageIndex"));
            this._btnDetails.ImageList = this._imageList;
            this._btnDetails.ImeMode = (System.Windows.Forms.ImeMode)(resources.GetObject("_btnDetails.ImeMode"));
            this._btnDetails.Location = (System.Drawing.Point)(resources.GetObject("_btnDetails.Location"));
            this._btnDetails.Name = "_btnDetails";
            this._btnDetails.RightToLeft = (System.Windows.Forms.RightToLeft)(resources.GetObject("_btnDetails.RightToLeft"));
            this._btnDetails.Size = (System.Drawing.Size)(resources.GetObject("_btnDetails.Size"));
            this._btnDetails.TabIndex = (int)(resources.GetObject("_btnDetails.TabIndex"));
            this._btnDetails.Text = resources.GetString("_btnDetails.Text");
            this._btnDetails.TextAlign = (System.Drawing.ContentAlignment)(resources.GetObject("_btnDetails.TextAlign"));
            this._btnDetails.Visible = (bool)(resources.GetObject("_btnDetails.Visible"));
            this._btnDetails.Click += new System.EventHandler(this._btnDetails_Click);

            this._imageList.ImageSize = (System.Drawing.Size)(resources.GetObject("_imageList.ImageSize"));
            this._imageList.ImageStream = (System.Windows.Forms.ImageListStreamer)(resources.GetObject("_imageList.ImageStream"));
            this._imageList.TransparentColor = System.Drawing.Color.Transparent;

            this._btnSaveDetails.AccessibleDescription = resources.GetString("_btnSaveDetails.AccessibleDescription");
            this._btnSaveDetails.AccessibleName = resources.GetString("_btnSaveDetails.AccessibleName");
            this._btnSaveDetails.Anchor = (System.Windows.Forms.AnchorStyles)(resources.GetObject("_btnSaveDetails.Anchor"));
            this._btnSaveDetails.BackgroundImage = (System.Drawing.Image)(resources.GetObject("_btnSaveDetails.BackgroundImage"));
            this._btnSaveDetails.Dock = (System.Windows.Forms.DockStyle)(resources.GetObject("_btnSaveDetails.Dock"));
            this._btnSaveDetails.Enabled = (bool)(resources.GetObject("_btnSaveDetails.Enabled"));
            this._btnSaveDetails.FlatStyle = (System.Windows.Forms.FlatStyle)(resources.GetObject("_btnSaveDetails.FlatStyle"));
            this._btnSaveDetails.Font = (System.Drawing.Font)(resources.GetObject("_btnSaveDetails.Font"));
            this._btnSaveDetails.Image = (System.Drawing.Image)(resources.GetObject("_btnSaveDetails.Image"));
            this._btnSaveDetails.ImageAlign = (System.Drawing.ContentAlignment)(resources.GetObject("_btnSaveDetails.ImageAlign"));
            this._btnSaveDetails.ImageIndex = (int)(resources.GetObject("_btnSaveDetails.ImageIndex"));
            this._btnSaveDetails.ImeMode = (System.Windows.Forms.ImeMode)(resources.GetObject("_btnSaveDetails.ImeMode"));
            this._btnSaveDetails.Location = (System.Drawing.Point)(resources.GetObject("_btnSaveDetails.Location"));
            this._btnSaveDetails.Name = "_btnSaveDetails";
            this._btnSaveDetails.RightToLeft = (System.Windows.Forms.RightToLeft)(resources.GetObject("_btnSaveDetails.RightToLeft"));
            this._btnSaveDetails.Size = (System.Drawing.Size)(resources.GetObject("_btnSaveDetails.Size"));
            this._btnSaveDetails.TabIndex = (int)(resources.GetObject("_btnSaveDetails.TabIndex"));
            this._btnSaveDetails.Text = resources.GetString("_btnSaveDetails.Text");
            this._btnSaveDetails.TextAlign = (System.Drawing.ContentAlignment)(resources.GetObject("_btnSaveDetails.TextAlign"));
            this._btnSaveDetails.Visible = (bool)(resources.GetObject("_btnSaveDetails.Visible"));
            this._btnSaveDetails.Click += new System.EventHandler(this.OnSave);

            this.AcceptButton = this._btnOK;
            this.AccessibleDescription = resources.GetString("$this.AccessibleDescription");
            this.AccessibleName = resources.GetString("$this.AccessibleName");
            this.AutoScaleBaseSize = (System.Drawing.Size)(resources.GetObject("$this.AutoScaleBaseSize"));
            this.AutoScroll = (bool)(resources.GetObject("$this.AutoScroll"));
            this.AutoScrollMargin = (System.Drawing.Size)(resources.GetObject("$this.AutoScrollMargin"));
            this.AutoScrollMinSize = (System.Drawing.Size)(resources.GetObject("$this.AutoScrollMinSize"));
            this.BackgroundImage = (System.Drawing.Image)(resources.GetObject("$this.BackgroundImage"));
            this.ClientSize = (System.Drawing.Size)(resources.GetObject("$this.ClientSize"));
            this.Controls.Add(this._btnSaveDetails);
            this.Controls.Add(this._btnDetails);
            this.Controls.Add(this._tbErrorDetails);
            this.Controls.Add(this._btnOK);
            this.Controls.Add(this._lvErrorStack);
            this.Controls.Add(this._lblSummary);
            this.Enabled = (bool)(resources.GetObject("$this.Enabled"));
            this.Font = (System.Drawing.Font)(resources.GetObject("$this.Font"));
            this.HelpButton = true;
            this.Icon = (System.Drawing.Icon)(resources.GetObject("$this.Icon"));
            this.ImeMode = (System.Windows.Forms.ImeMode)(resources.GetObject("$this.ImeMode"));
            this.Location = (System.Drawing.Point)(resources.GetObject("$this.Location"));
            this.MaximizeBox = false;
            this.MaximumSize = (System.Drawing.Size)(resources.GetObject("$this.MaximumSize"));
            this.MinimizeBox = false;
            this.MinimumSize = (System.Drawing.Size)(resources.GetObject("$this.MinimumSize"));
            this.Name = "ErrorsDisplayForm";
            this.RightToLeft = (System.Windows.Forms.RightToLeft)(resources.GetObject("$this.RightToLeft"));
            this.ShowInTaskbar = false;
            this.StartPosition = (System.Windows.Forms.FormStartPosition)(resources.GetObject("$this.StartPosition"));
            this.Text = resources.GetString("$this.Text");
            this.Load += new System.EventHandler(this.OnLoad);
            this.ResumeLayout(false);

        }

        /// <summary>
        /// Sets the soapexception.
        /// </summary>
        private System.Web.Services.Protocols.SoapException SoapException
        {
            set
            {
                // The XPath matches Exception elements at any depth whose namespace URI equals the
                // fault-details namespace, whatever prefix they use. A null Detail or no matches
                // takes the fallback branch.
                System.Xml.XmlNodeList exceptions = (value.Detail == null) ? null : value.Detail.SelectNodes("//*[namespace-uri(.)='" + SOAPAdapter.NAMESPACE_EVOLUTION_FAULT_DETAILS + "' and local-name(.)='Exception']");
                if (exceptions != null && exceptions.Count > 0)
                {
                    // Unlike SetException, no row is selected here, so the details box stays empty
                    // until the user picks a row.
                    _lvErrorStack.Items.Clear();
                    foreach (System.Xml.XmlNode node in exceptions)
                    {
                        System.Xml.XmlElement element = node as System.Xml.XmlElement;
                        if (element != null)
                        {
                            // Each matching element becomes one row built from its parsed detail;
                            // matched nodes that are not elements are skipped.
                            _lvErrorStack.Items.Add(new ExceptionDetail(element));
                        }
                    }
                }
                else
                {
                    // Fallback shows the SoapException itself as a single row; its inner
                    // exceptions are not walked.
                    System.Collections.ArrayList arr = new System.Collections.ArrayList();
                    arr.Add(value);
                    SetException(arr);
                }
            }
        }

        /// <summary>
        /// Sets the exception.
        /// </summary>
        /// <param name="exceptions">The exceptions.</param>
        private void SetException(System.Collections.ArrayList exceptions)
        {
            // Entries that are not Exception instances are skipped.
            _lvErrorStack.Items.Clear();

            for (int i = 0; i < exceptions.Count; ++i)
            {
                System.Exception ex = exceptions[i] as System.Exception;
                if (ex != null)
                {
                    _lvErrorStack.Items.Add(new ExceptionDetail(ex));
                }
            }
            // Marks the first row as selected; selection changes are handled by
            // ListView_SelectionChange, which shows that row's trace.
            _lvErrorStack.Items[0].Selected = true;
        }

        /// <summary>
        /// Shows the stack trace for the selected error message.
        /// </summary>
        private void ListView_SelectionChange(object sender, System.EventArgs e)
        {
            System.Windows.Forms.ListView.SelectedListViewItemCollection selectedItems = _lvErrorStack.SelectedItems;
            if (selectedItems != null)
            {
                // No selection clears the box; a selected item that is not an ExceptionDetail
                // leaves the text as it was.
                if (selectedItems.Count > 0)
                {
                    ExceptionDetail detail = selectedItems[0] as ExceptionDetail;
                    if (detail != null)
                    {
                        _tbErrorDetails.Text = detail.StackTrace;
                    }
                }
                else
                {
                    _tbErrorDetails.Text = "";
                }
            }
        }

        /// <summary>
        /// Shows or hides the details of the stack trace and resizes the form.
        /// </summary>
        private void _btnDetails_Click(object sender, System.EventArgs e)
        {
            // The details box's current visibility decides the direction, so each click reverses
            // the last state.
            ShowDetails(!_tbErrorDetails.Visible);
        }

        /// <summary>
        /// Shows or hides the details of the stack trace and resizes the form.
        /// </summary>
        private void ShowDetails(bool show)
        {
            // Suspends layout so the anchor, size and position changes below apply together.
            this.SuspendLayout();
            if (show)
            {
                // With Bottom removed from these anchors, the added form height opens space below
                // the buttons instead of stretching the list or moving the buttons down.
                _lvErrorStack.Anchor = System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
                _btnDetails.Anchor = System.Windows.Forms.AnchorStyles.Right | System.Windows.Forms.AnchorStyles.Top;
                _btnSaveDetails.Anchor = System.Windows.Forms.AnchorStyles.Right | System.Windows.Forms.AnchorStyles.Top;
                _btnOK.Anchor = System.Windows.Forms.AnchorStyles.Right | System.Windows.Forms.AnchorStyles.Top;
                // For example, a recorded height of 120 makes the form 120 pixels taller.
                this.Height += _errordetailsHeight;
                // Image 0 of the list marks the expanded state and image 1 the collapsed state.
                _btnDetails.Image = _imageList.Images[0];
                _tbErrorDetails.Visible = true;
                _tbErrorDetails.Height = _errordetailsHeight;

                // For example, OK at Y=200 with a recorded offset of 40 puts the box's top at 240.
                System.Drawing.Point point = new System.Drawing.Point(_tbErrorDetails.Location.X, _btnOK.Location.Y + _detailsOffsetFromOK);
                _tbErrorDetails.Location = point;
            }
            else
            {
                // Remembers the current height before hiding, so the next expand restores the same
                // size.
                _errordetailsHeight = _tbErrorDetails.Height;
                _tbErrorDetails.Visible = false;
                this.Height -= _errordetailsHeight;
                _btnDetails.Image = _imageList.Images[1];
                // Anchoring to Bottom again lets the list stretch and the buttons follow the
                // bottom edge while the details box is hidden.
                _lvErrorStack.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right | System.Windows.Forms.AnchorStyles.Left;
                _btnDetails.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
                _btnSaveDetails.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
                _btnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            }
            this.ResumeLayout();
        }

        /// <summary>
        /// OnLoad
        /// </summary>
        private void OnLoad(object sender, System.EventArgs e)
        {
            // Both values must come from the designed layout, before the first ShowDetails(false)
            // moves or hides anything.
            _errordetailsHeight = _tbErrorDetails.Height;
            _detailsOffsetFromOK = _tbErrorDetails.Location.Y - _btnOK.Location.Y;

            // An explicit TitleText wins; otherwise a non-null ApplicationName becomes the title;
            // otherwise the resource title stays.
            if (!_titleSet)
            {
                if (ApplicationName != null)
                {
                    this.TitleText = ApplicationName;
                }
            }
            // The dialog always opens with the details collapsed.
            ShowDetails(false);
        }

        /// <summary>
        /// Called when save is clicked.
        /// </summary>
        private void OnSave(object sender, System.EventArgs e)
        {
            System.Windows.Forms.SaveFileDialog saveFileDialog = new System.Windows.Forms.SaveFileDialog();
            saveFileDialog.AddExtension = true;
            saveFileDialog.DefaultExt = "txt";
            // Pairs of description and pattern separated by '|': a text-file entry for *.txt, then
            // an all-files entry for *.*.
            saveFileDialog.Filter = s_textFileDescription + "|*.txt|" + s_allFileDescription + "|*.*";

            // Only an OK result writes a file; cancelling does nothing.
            if (saveFileDialog.ShowDialog(this) == System.Windows.Forms.DialogResult.OK)
            {
                SaveErrorsToFile(saveFileDialog.FileName);
            }
        }

        /// <summary>
        /// Saves the errors to file.
        /// </summary>
        private void SaveErrorsToFile(string filename)
        {
            // The finally block closes the writer even when writing throws; any exception from
            // creating or writing the file propagates out of OnSave.
            System.IO.StreamWriter writer = null;
            try
            {
                writer = System.IO.File.CreateText(filename);
                int numMessages = _lvErrorStack.Items.Count;
                WriteHeader(writer, numMessages);
                int index = 1;

                // The loop casts every item to ExceptionDetail, which holds because this class
                // adds rows only as ExceptionDetail.
                foreach (ExceptionDetail detail in _lvErrorStack.Items)
                {
                    writer.WriteLine();
                    // For example, the second of three rows gives "Message 2 of 3", underlined
                    // with 14 dashes.
                    string messageHeader = string.Format("Message {0} of {1}", index, numMessages);
                    writer.WriteLine(messageHeader);
                    writer.WriteLine(Underline(messageHeader, false));
                    writer.WriteLine();
                    WriteErrorDetail(writer, detail);
                    index++;
                }
            }
            finally
            {
                if (writer != null)
                {
                    writer.Close();
                }
            }
        }

        /// <summary>
        /// Writes the header.
        /// </summary>
        void WriteHeader(System.IO.StreamWriter writer, int numMessages)
        {
            // For example, ApplicationName "MyApp" gives "MyApp Error Report", underlined with 18
            // '=' signs; a null name gives just "Error Report".
            System.Text.StringBuilder header = new System.Text.StringBuilder();
            if (ApplicationName != null)
            {
                header.Append(ApplicationName);
                header.Append(" ");
            }
            header.Append("Error Report");
            writer.WriteLine();
            writer.WriteLine(header);
            writer.WriteLine(Underline(header.ToString(), true));
            writer.WriteLine();
            // "R" is the RFC 1123 date pattern.
            writer.WriteLine("Date & Time    : " + System.DateTime.Now.ToString("R"));
            writer.WriteLine("Total Messages : " + numMessages);
        }

        /// <summary>
        /// Writes the error detail.
        /// </summary>
        private void WriteErrorDetail(System.IO.StreamWriter writer, ExceptionDetail detail)
        {
            // Labels are padded to one width so values line up; null fields print placeholders,
            // but the Detail line is left out entirely when null.
            writer.Write("Message : ");
            if (detail.UserMessage != null)
                writer.WriteLine(detail.UserMessage);
            else
                writer.WriteLine("<None>");
            writer.Write("Id      : ");
            if (detail.ErrorId != null)
                writer.WriteLine(detail.ErrorId);
            else
                writer.WriteLine("<Unknown>");
            if (detail.DetailMessage != null)
                writer.WriteLine("Detail  : " + detail.DetailMessage);
            writer.Write("Stack   : ");
            if (detail.StackTrace != null)
                writer.WriteLine(detail.StackTrace);
            else
                writer.WriteLine("<None>");
        }

        /// <summary>
        /// Returns the string with an appropriate underline.
        /// </summary>
        private string Underline(string str, bool thick)
        {
            // The result is one underline character per character of str, with no newline.
            char underline = (thick) ? '=' : '-';
            System.Text.StringBuilder s = new System.Text.StringBuilder();
            s.Append(underline, str.Length);
            return s.ToString();
        }


        #region Private nested classes

        /// <summary>
        /// Represents a exception.
        /// </summary>
        private class ExceptionDetail : System.Windows.Forms.ListViewItem
        {
            /// <summary>
            /// Each constructor fills one source: the first sets _exception or _SSException, the
            /// second only _soapDetail. The properties look at _soapDetail, then _SSException, then
            /// _exception.
            /// </summary>
            private System.Exception _exception;
            private SSException _SSException;
            private EvolutionSOAPDetail _soapDetail;

            /// <summary>
            /// Initializes a new instance of the <see cref="ExceptionDetail"/> class.
            /// </summary>
            /// <param name="exception">The exception.</param>
            public ExceptionDetail(System.Exception exception)
            {
                // An SSException is kept apart so its ExceptionId and its own messages and trace
                // are used.
                if (exception is SSException)
                {
                    _SSException = (SSException)exception;
                    _exception = null;
                }
                else
                {
                    _exception = exception;
                    _SSException = null;
                }
                _soapDetail = null;
                // Runs after the fields are assigned, because BuildItem reads the properties.
                BuildItem();
            }

            /// <summary>
            /// Initializes a new instance of the <see cref="ExceptionDetail"/> class.
            /// </summary>
            /// <param name="elemRoot">The elem root.</param>
            public ExceptionDetail(System.Xml.XmlElement elemRoot)
            {
                // The SOAP element is parsed into the detail object, which then supplies every
                // property below.
                _soapDetail = new EvolutionSOAPDetail(elemRoot);
                BuildItem();
            }

            /// <summary>
            /// Gets the error id.
            /// </summary>
            public string ErrorId
            {
                // Plain exceptions have no id, so their Id column is empty and the saved file
                // shows "<Unknown>".
                get
                {
                    if (_soapDetail != null)
                    {
                        return _soapDetail.ErrorId;
                    }
                    else if (_SSException != null)
                    {
                        return _SSException.ExceptionId;
                    }
                    return null;
                }
            }

            /// <summary>
            /// Gets the user message.
            /// </summary>
            public string UserMessage
            {
                get
                {
                    if (_soapDetail != null)
                    {
                        return _soapDetail.UserMessage;
                    }
                    else if (_SSException != null)
                    {
                        return _SSException.UserMessage;
                    }
                    else if (_exception != null)
                    {
                        return _exception.Message;
                    }
                    return null;
                }
            }

            /// <summary>
            /// Gets the detail message.
            /// </summary>
            public string DetailMessage
            {
                get
                {
                    if (_soapDetail != null)
                    {
                        return _soapDetail.DetailMessage;
                    }
                    else if (_SSException != null)
                    {
                        return _SSException.DetailMessage;
                    }
                    // For a plain exception the detail is the same text as Message.
                    return _exception.Message;
                }
            }

            /// <summary>
            /// Gets the stack trace.
            /// </summary>
            public string StackTrace
            {
                get
                {
                    if (_soapDetail != null)
                    {
                        return _soapDetail.StackTrace;
                    }
                    else if (_SSException != null)
                    {
                        return _SSException.StackTrace;
                    }
                    else if (_exception != null)
                    {
                        // Builds the type's full name, a CRLF, then the stack trace; an exception
                        // with no trace yields just the name and line break.
                        System.Text.StringBuilder sb = new System.Text.StringBuilder();
                        sb.Append(_exception.GetType().FullName);
                        sb.Append("\r\n");
                        sb.Append(_exception.StackTrace);
                        return sb.ToString();
                    }
                    return null;
                }
            }

            /// <summary>
            /// Rebuilds the item associated with this exception detail.
            /// </summary>
            private void BuildItem()
            {
                // Text fills the first column (_chId) and the added subitem the second
                // (_chMessage), matching the column order set in InitializeComponent.
                this.Text = ErrorId;
                SubItems.Add(UserMessage);
            }
        }
        #endregion

        #region Private Static members
        /// <summary>
        /// Both descriptions are looked up once, when the class is first used, with the last
        /// argument as fallback text.
        /// </summary>
        private static string s_textFileDescription = LansaRio.Common.Util.I18N.NamespaceResources.GetText(typeof(InternalUtilErrorDisplayForm), TEXT_FILE_DESC_KEY, "TEXT FILE");
        private static string s_allFileDescription = LansaRio.Common.Util.I18N.NamespaceResources.GetText(typeof(InternalUtilErrorDisplayForm), ALL_FILE_DESC_KEY, "ALL FILE");
        #endregion
    }
}
