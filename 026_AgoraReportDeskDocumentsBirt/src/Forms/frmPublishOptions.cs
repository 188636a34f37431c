/*
 * Collects BIRT publishing choices (output format, archive name and report parameter values) and
 * returns them through Options. The constructor loads the parameter definitions into a tree,
 * records each visible parameter's default in _parameterValues keyed by ID, and then restores any
 * values saved from the last publish by name. Selecting a tree node puts one of four reused editor
 * controls in the right-hand panel, and that editor's change event writes back into
 * _parameterValues under the current selection. On OK each stored value is checked against the
 * parameter's null and blank rules and copied into Options keyed by parameter name. The query
 * assist opens an engine session on first use, and Dispose shuts it down.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Common;
using Agora.Gateway;
using Agora.Common.Base;
using Agora.Engine;
using csAgora = Agora.Gateway.csAgora;
using System.Net;

namespace Agora.ReportDesk.Documents.Birt.Forms
{
    public partial class frmPublishOptions : Form
    {
        /// <summary>
        /// Parameter definitions used for lookups by ID and by name. Stays null if loading fails in
        /// the constructor, and then every later Find call throws.
        /// </summary>
        private BirtParameterStorage _parameters;
        private BirtDocumentHandler _doc;
        private ReportDeskUser _user;
        private BirtPublishingOptions _options = new BirtPublishingOptions();
        /// <summary>
        /// ID of the parameter whose editor is showing, and the key that every editor change
        /// handler writes to. It is reset to 0 when the root or a group node is selected.
        /// </summary>
        private int _selectedParameter = 0;
        private csAgora _engine;

        /// <summary>
        /// One instance of each editor is created here and reused for every selection;
        /// tvParameters_AfterSelect refills whichever one it shows.
        /// </summary>
        private BirtTextParameterEntry _textEntry = new BirtTextParameterEntry();
        private BirtComboParameterEntry _comboEntry = new BirtComboParameterEntry();
        private BirtRadioParameterEntry _radioEntry = new BirtRadioParameterEntry();
        private BirtTextNullableParameter _textNullableEntry = new BirtTextNullableParameter();

        /// <summary>
        /// Current value for each parameter ID. LoadParameters adds only visible parameters, so
        /// hidden ones are never validated or published unless the last publish buffer restores
        /// them.
        /// </summary>
        private Dictionary<int, string> _parameterValues = new Dictionary<int, string>();

        public frmPublishOptions(string lastPublishBuffer, ReportDeskNode node, ReportDeskUser user, BirtDocumentHandler doc)
        {
            InitializeComponent();

            _doc = doc;
            _user = user;

            // Translates the designer-built controls first; the format items added below are
            // translated one by one because they are not part of the designer layout.
            _doc.FireRequestEngineFormTranslation(this);
            
            // The tree stays disabled, and AfterSelect stays unsubscribed, unless the parameter
            // load below succeeds.
            this.tvParameters.Enabled = false;

            // Item order matters: index 0 means HTML and index 1 means PDF, both in
            // DecodeLastPublishBuffer and in cmdOK_Click.
            this.cmboFormat.Items.Add(_doc.FireRequestEngineTranslation("@HTML").TranslatedValue);
            this.cmboFormat.Items.Add(_doc.FireRequestEngineTranslation("@PDF& &-").TranslatedValue);
            
            this.cmboFormat.SelectedIndex = 0;

            // Both text editors share one assist handler, which works on whatever
            // _selectedParameter holds when it runs.
            _textEntry.ValueChanged += new EventHandler(_textEntry_ValueChanged);
            _textEntry.AssistParameter += new AssistParameterHandler(_text_AssistParameter);
            _comboEntry.SelectedValueChanged += new EventHandler(_comboEntry_SelectedValueChanged);
            _radioEntry.CheckedChanged += new EventHandler(_radioEntry_CheckedChanged);
            _textNullableEntry.ValueChanged += new EventHandler(_textNullableEntry_ValueChanged);
            _textNullableEntry.AssistParameter += new AssistParameterHandler(_text_AssistParameter);

            _textEntry.Dock = DockStyle.Fill;
            _comboEntry.Dock = DockStyle.Fill;
            _radioEntry.Dock = DockStyle.Fill;  
            _textNullableEntry.Dock = DockStyle.Fill;

            // Default archive name is the current year followed by a two-digit month and day; for
            // example month 3 and day 7 give "03" and "07" after the four year digits.
            this.txtArchiveName.Text = DateTime.Now.Year.ToString() + DateTime.Now.Month.ToString("00") + DateTime.Now.Day.ToString("00");
            
            // Any failure while reading or listing the parameters is swallowed, which leaves an
            // empty, disabled tree.
            try
            {
                _parameters = BirtDocumentHandler.GetBirtParameters(node, user);
                LoadParameters();
                this.tvParameters.Enabled = true;
                this.tvParameters.AfterSelect += new TreeViewEventHandler(tvParameters_AfterSelect);
            }
            catch (Exception)
            {
            }

            // Runs after LoadParameters so that restored values overwrite the defaults it stored,
            // and a restored archive name replaces the date-based default.
            DecodeLastPublishBuffer(lastPublishBuffer);
        }

        private void DecodeLastPublishBuffer(string buffer)
        {
            try
            {
                // If the buffer cannot be parsed, the outer catch leaves every constructor default
                // untouched.
                BirtPublishingOptions options = BirtPublishingOptions.FromBuffer(buffer);

                this.txtArchiveName.Text = options.ArchiveName;
                this.chkArchive.Checked = options.IsArchiveEnabled;

                // Formats other than HTML and PDF leave the combo on its current selection.
                switch (options.StaticFormat)
                {
                    case BirtPublishingOptions.BirtStaticPublishFormat.HTML:
                        this.cmboFormat.SelectedIndex = 0;
                        break;

                    case BirtPublishingOptions.BirtStaticPublishFormat.PDF:
                        this.cmboFormat.SelectedIndex = 1;
                        break;
                }

                foreach (KeyValuePair<string, string> item in options.Parameters)
                {
                    // Stored options are keyed by parameter name, but this form keys values by ID.
                    // A name that Find cannot resolve is skipped, and the default for any parameter
                    // not restored stays in place.
                    try
                    {
                        // The indexer adds an entry for any ID that Find resolves, including
                        // parameters that LoadParameters left out of the tree.
                        _parameterValues[_parameters.Find(item.Key).ID] = item.Value;
                    }
                    catch (Exception)
                    {
                    }
                }

            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Each editor handler stores its value under _selectedParameter. tvParameters_AfterSelect
        /// sets that ID before filling an editor, so change events raised while it loads a value
        /// land on the right key.
        /// </summary>
        private void _textNullableEntry_ValueChanged(object sender, EventArgs e)
        {
            _parameterValues[_selectedParameter] = _textNullableEntry.Value;
        }

        private void _radioEntry_CheckedChanged(object sender, EventArgs e)
        {
            _parameterValues[_selectedParameter] = _radioEntry.Value;
        }

        private void _comboEntry_SelectedValueChanged(object sender, EventArgs e)
        {
            // Stores the Value of the selected entry rather than its display text, matching the
            // comparison made when the combo is filled.
            _parameterValues[_selectedParameter] = _comboEntry.Value.Value;
        }

        private void _textEntry_ValueChanged(object sender, EventArgs e)
        {
            _parameterValues[_selectedParameter] = _textEntry.Value;
        }

        private void tvParameters_AfterSelect(object sender, TreeViewEventArgs e)
        {
            // Only parameter nodes carry a Tag. The root and group nodes have none, so selecting
            // them clears the panel.
            if (e.Node.Tag == null)
            {
                _selectedParameter = 0;
                this.panelParameters.Controls.Clear();
                return;
            }
                
            try
            {
                // The Tag is the boxed integer ID set in LoadParameters.
                _selectedParameter = (int)e.Node.Tag;
                // The as cast gives null for a non-scalar match, which then throws on the next
                // line and is shown by the catch below as a message in the panel.
                BirtScalarParameter parameter = _parameters.Find(_selectedParameter) as BirtScalarParameter;

                // A non-empty ValueExpression sends the parameter to a text editor whatever its
                // ControlType is.
                if (parameter.ControlType == BirtScalarParameter.ControlTypes.TextBox || parameter.ValueExpression.Length > 0)
                {
                    if (parameter.AllowNull)
                    {
                        _textNullableEntry.Title = e.Node.Text;
                        // The indexer throws if no value was stored for this ID, and the catch
                        // below displays that message instead of an editor.
                        _textNullableEntry.Value = _parameterValues[_selectedParameter];
                        _textNullableEntry.ConcealValue = parameter.ConcealValue;
                        _textNullableEntry.EnableAssist = parameter.HasQuery;

                        this.panelParameters.Controls.Clear();
                        this.panelParameters.Controls.Add(_textNullableEntry);
                    }
                    else
                    {
                        _textEntry.Title = e.Node.Text;
                        _textEntry.Value = _parameterValues[_selectedParameter];
                        _textEntry.EnableAssist = parameter.HasQuery;
                        _textEntry.ConcealValue = parameter.ConcealValue;

                        this.panelParameters.Controls.Clear();
                        this.panelParameters.Controls.Add(_textEntry);
                    }
                }
                else if (parameter.ControlType == BirtScalarParameter.ControlTypes.ComboBox || parameter.ControlType == BirtScalarParameter.ControlTypes.ListBox)
                {
                    _comboEntry.Title = e.Node.Text;
                    _comboEntry.ClearValues();

                    // IsDynamic is driven by the MustMatch flag of the definition.
                    _comboEntry.IsDynamic = parameter.MustMatch;
                    
                    // Falls back to the first item when no value matches. When several items
                    // match, the last one wins because the loop keeps overwriting selectedIndex.
                    int selectedIndex = 0;

                    for (int i = 0; i < parameter.Values.Count; i++)
                    {
                        _comboEntry.AddValue(parameter.Values[i]);

                        if (_parameterValues[_selectedParameter] == parameter.Values[i].Value)
                            selectedIndex = i;
                    }

                    _comboEntry.SetSelectedIndex(selectedIndex);

                    this.panelParameters.Controls.Clear();
                    this.panelParameters.Controls.Add(_comboEntry);

                }
                else if (parameter.ControlType == BirtScalarParameter.ControlTypes.RadioButton)
                {
                    _radioEntry.Title = e.Node.Text;
                    _radioEntry.ClearValues();

                    for (int i = 0; i < parameter.Values.Count; i++)
                    {
                        // Each button is checked only if its value equals the stored one, so no
                        // button is checked when nothing matches.
                        _radioEntry.AddValue(parameter.Values[i], (_parameterValues[_selectedParameter] == parameter.Values[i].Value ? true : false));
                    }

                    this.panelParameters.Controls.Clear();
                    this.panelParameters.Controls.Add(_radioEntry);

                }
                else
                {
                    // Control types not handled above get an empty panel.
                    this.panelParameters.Controls.Clear();
                }

            }
            catch (Exception ex)
            {
                // Any failure while building an editor replaces the panel with a docked label
                // showing the exception message.
                this.panelParameters.Controls.Clear();
                Label label = new Label();
                label.Text = ex.Message;
                label.Dock = DockStyle.Fill;
                this.panelParameters.Controls.Add(label);
            }
        }

        private void _text_AssistParameter()
        {
            // Runs when a text editor asks for help. Parameters without a query return at once.
            BirtScalarParameter selectedParameter = _parameters.Find(_selectedParameter) as BirtScalarParameter;

            if (!selectedParameter.HasQuery)
            {
                return;
            }

            try
            {
                // Resolves the parameter's query against the current values twice: once at its
                // QueryPosition for the lookup and once with -1 for the conversion check below.
                string sqlBuffer = _parameters.Querys[selectedParameter.QueryIndex].GetResolvedQueryBuffer(_parameterValues, selectedParameter.QueryPosition);

                string testBuffer = _parameters.Querys[selectedParameter.QueryIndex].GetResolvedQueryBuffer(_parameterValues, -1);


                csDtoQuerySqlList sqlList = new csDtoQuerySqlList();
                
                // Holding Ctrl while asking for assist shows the resolved SQL before the lookup
                // runs.
                if((Control.ModifierKeys & Keys.Control) != 0)
                {
                    MessageBox.Show(sqlBuffer);
                }
                
                sqlList.AbortOnErrors = false;
                sqlList.Add(sqlBuffer);

                // The first read of Engine starts the session and logon, and any exception thrown
                // there ends in the message box below.
                this.Engine.Fenteno.Query.LookupSQLGrouping(ref sqlList, "@PARAM|", "|::|");

                csDtoQueryItem query = new csDtoQueryItem();
                csDtoLookup lookup = new csDtoLookup();

                csDtoQueryFeedBackList feedBack = this.Engine.Fenteno.Query.ConvertSQLToQuery(testBuffer, ref query);

                // Any feedback items returned from the conversion end the method here.
                if (feedBack.Item != null && feedBack.Item.Length > 0)
                {
                    return;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        /// <summary>
        /// Lazily created engine session, built on first access and cached for the life of the
        /// form.
        /// </summary>
        private csAgora Engine
        {
            get
            {
                // _engine is assigned before the session, logon and start steps. If one of them
                // throws, later reads return this instance without repeating those steps, and
                // Dispose still tries to shut it down.
                if (_engine == null)
                {
                    _engine = new csAgora();
                    _engine.System.SilentRunning = false;

                    string feedBack = "";

                    // The session identifies itself as "BIRT/" followed by the local host name,
                    // and a refusal throws the feedback text.
                    if (!_engine.System.SessionStart(csEngineConstants.LS_APPLICATION.LS_APP_BIRT, ref feedBack, BirtDocumentHandler.SQSEngineURL, "BIRT/" + Dns.GetHostName()))
                    {
                        throw new Exception(feedBack);
                    }

                    string resultBuffer = "";
                    string comments = "";
                    string responseCode = "";
                   

                    // Logs on as the form's user with the decrypted stored password. Any result
                    // other than OK throws with the result buffer as the message.
                    if (_engine.Users.Logon(_user.UserName, ReportDeskCommon.DecryptPWD(_user.RealPassword, "ENCRYPTION_SECURITY_PASSWORD_PLACEHOLDER"), csDtoUser.LS_USER_VALIDATE_MODE.NORMAL, 999999, ref resultBuffer, ref comments) != csDtoUser.LS_USER_VALIDATE.OK)
                    {
                        throw new Exception(resultBuffer);
                    }

                    // The start step runs only when it has not already completed; on failure the
                    // user is logged off before the exception is raised.
                    if (!_engine.Fenteno.System.StartDone)
                    {
                        if (!_engine.Fenteno.System.Start(ref responseCode))
                        {
                            _engine.Users.Logoff(_user.UserName, ref resultBuffer, ref comments);
                            throw new Exception(responseCode);
                        }
                    }
                }

                return _engine;
            }
        }

        /// <summary>
        /// Builds a tree with one root. Image index 2 marks the root, 1 marks a group and 0 marks a
        /// single parameter, matching the key order of the designer image list.
        /// </summary>
        private void LoadParameters()
        {
            TreeNode rootNode = new TreeNode(_doc.FireRequestEngineTranslation("@XLBM_PARAMS").TranslatedValue, 2, 2);

            TreeNode node = null;
            for (int i = 0; i < _parameters.Parameters.Count; i++)
            {
                // Reset on each pass so that a hidden top-level scalar adds nothing to the root.
                node = null;

                switch (_parameters.Parameters[i].Type)
                {
                    // Cascading groups nest each visible parameter under the previous visible one;
                    // for example, A, B and C appear as group > A > B > C. Hidden members are
                    // skipped, and the chain continues from the last visible node.
                    case BirtParameterBase.ParameterTypes.Cascading: 
                        BirtCascadingParameterGroup cascading = _parameters.Parameters[i] as BirtCascadingParameterGroup;
                        if (cascading.PromptText.Length == 0)
                        {
                            node = new TreeNode(cascading.Name, 1, 1);
                        }
                        else
                        {
                            node = new TreeNode(cascading.PromptText, 1, 1);
                        }

                        TreeNode currentParamNode = node;
                        TreeNode subNode;
                        {
                            for (int j = 0; j < cascading.Parameters.Count; j++)
                            {
                                BirtScalarParameter parameter = cascading.Parameters[j];

                                if (!parameter.IsHidden)
                                {
                                    if (parameter.PromptText.Length == 0)
                                    {
                                        subNode = new TreeNode(parameter.Name, 0, 0);
                                    }
                                    else
                                    {
                                        subNode = new TreeNode(parameter.PromptText, 0, 0);
                                    }
                                    
                                    // Seeds the stored value with the default, so an untouched
                                    // parameter is published with its default.
                                    _parameterValues[parameter.ID] = parameter.DefaultValue;

                                    
                                    if(!parameter.IsHidden)
                                         subNode.Tag = parameter.ID;
                                    
                                    currentParamNode.Nodes.Add(subNode);

                                    currentParamNode = subNode;
                                }
                            }
                        }

                        break;

                    // Plain groups list their visible parameters as flat children of the group
                    // node, labelled by DisplayName or by Name when it is empty.
                    case BirtParameterBase.ParameterTypes.Group:
                        BirtParameterGroup group = _parameters.Parameters[i] as BirtParameterGroup;
                        if (group.DisplayName.Length == 0)
                        {
                            node = new TreeNode(group.Name, 1, 1);
                        }
                        else
                        {
                            node = new TreeNode(group.DisplayName, 1, 1);
                        }

                        {
                            for (int j = 0; j < group.Parameters.Count; j++)
                            {
                                BirtScalarParameter parameter = group.Parameters[j];

                                if (!parameter.IsHidden)
                                {
                                    if (parameter.PromptText.Length == 0)
                                    {
                                        subNode = new TreeNode(parameter.Name, 0, 0);
                                    }
                                    else
                                    {
                                        subNode = new TreeNode(parameter.PromptText, 0, 0);
                                    }
                                    
                                    _parameterValues[parameter.ID] = parameter.DefaultValue;

                                    if(!parameter.IsHidden)
                                         subNode.Tag = parameter.ID;
                                    
                                    node.Nodes.Add(subNode);

                                }
                            }
                        }
                        break;

                    // Top-level scalars become direct children of the root, or nothing at all when
                    // hidden.
                    case BirtParameterBase.ParameterTypes.Scalar:
                        BirtScalarParameter item = _parameters.Parameters[i] as BirtScalarParameter;
                        if (!item.IsHidden)
                        {
                            if (item.PromptText.Length == 0)
                            {
                                node = new TreeNode(item.Name, 0, 0);
                            }
                            else
                            {
                                node = new TreeNode(item.PromptText, 0, 0);
                            }
                            
                            _parameterValues[item.ID] = item.DefaultValue;

                            if(!item.IsHidden)
                                 node.Tag = item.ID;
                        }
                        break;
                }

                // Group and cascading nodes are added even when none of their members are visible.
                if (node != null)
                {
                    rootNode.Nodes.Add(node);
                }
            }

            // Only the root is expanded, so group contents start collapsed.
            rootNode.Expand();

            this.tvParameters.Nodes.Add(rootNode);

        }

        /// <summary>
        /// Filled only by cmdOK_Click; until then it holds a fresh BirtPublishingOptions.
        /// </summary>
        public BirtPublishingOptions Options
        {
            get { return _options; }
        }

        /// <summary>
        /// Closes and disposes without setting DialogResult, and the Dispose override below ends
        /// any engine session.
        /// </summary>
        private void button2_Click(object sender, EventArgs e)
        {
            Close();
            Dispose();
        }

        private void cmdOK_Click(object sender, EventArgs e)
        {
            // Archive and format settings are written before validation, so they are already
            // changed in Options even when a parameter check fails.
            _options.ArchiveName = this.txtArchiveName.Text;
            _options.IsArchiveEnabled = this.chkArchive.Checked;
            
            // Any index other than 0 is taken as PDF.
            if(this.cmboFormat.SelectedIndex == 0)
            {
                _options.StaticFormat = BirtPublishingOptions.BirtStaticPublishFormat.HTML;
            }
            else
            {
                _options.StaticFormat = BirtPublishingOptions.BirtStaticPublishFormat.PDF;
            }

            try
            {
                // The parameter list is rebuilt from scratch on each attempt. A failed check
                // leaves it partly filled and the dialog still open.
                _options.Parameters.Clear();
                foreach (KeyValuePair<int, string> item in _parameterValues)
                {
                    BirtScalarParameter parameter = _parameters.Find(item.Key) as BirtScalarParameter;

                    // A null value passes only if the parameter allows null, and an empty string
                    // passes only if it allows blanks. The error text uses the prompt, or the name
                    // when the prompt is empty.
                    if (item.Value == null)
                    {
                        if (!parameter.AllowNull)
                        {
                            TranslationRequest request = new TranslationRequest("@CANNOT_BE%", true);
                            request.AddParameter(parameter.PromptText.Length > 0 ? parameter.PromptText : parameter.Name, false);
                            request.AddParameter("Null", false);
                            
                            throw new Exception(_doc.TranslateValue(request, (parameter.PromptText.Length > 0 ? parameter.PromptText : parameter.Name) + " Cannot Be Null"));
                        }
                    }
                    else if (item.Value.Length == 0 && !parameter.AllowBlank)
                    {
                        
                        TranslationRequest request = new TranslationRequest("@CANNOT_BE%", true);
                        request.AddParameter(parameter.PromptText.Length > 0 ? parameter.PromptText : parameter.Name , false);
                        request.AddParameter("@BLANK", true);
                        
                        throw new Exception(_doc.TranslateValue(request, (parameter.PromptText.Length > 0 ? parameter.PromptText : parameter.Name) + " Cannot Be Blank"));
                    }

                    // Stored under the parameter name, the same key DecodeLastPublishBuffer
                    // resolves through Find on the next publish.
                    _options.Parameters.Add(parameter.Name, item.Value);
                }

                // Reached only when every value passed, and setting it closes a modal dialog with
                // OK.
                this.DialogResult = DialogResult.OK;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }

        }

        /// <summary>
        /// The name box and its group are enabled only while archiving is checked.
        /// </summary>
        private void chkArchive_CheckedChanged(object sender, EventArgs e)
        {
            this.gbArchiveName.Enabled = this.chkArchive.Checked;
            this.txtArchiveName.Enabled = this.chkArchive.Checked;
        }

        /// <summary>
        /// Ends the engine session in this order: engine shutdown, logoff, then session shutdown.
        /// Errors are ignored so that component and base disposal always run, and this happens
        /// whether or not disposing is true.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (_engine != null)
            {
                string feedBack = "";
                string responseCode = "";
                
                try
                {
                    _engine.Fenteno.System.Shutdown(ref feedBack);
                    _engine.Users.Logoff(_user.UserName, ref feedBack, ref responseCode);
                    _engine.System.SessionShutdown(ref responseCode);
                }
                catch (Exception)
                {
                }
            }

            if (disposing && (components != null))
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }
    }
}
