/*
 * Provides the tab where a button drawing object's name, caption, click mode and write-back flag
 * are edited. The constructor loads values from the button's Data and subscribes to the parent
 * dialog's GetData event. Radio buttons and the string table, pick list and jump dialogs write
 * straight into the button while the user works. parent_GetData later validates the name and the
 * mode's definition, commits name, caption and write-back, and reports through e.ErrorTab: 1 for a
 * name problem, 0 for a missing definition, -1 when all is fine. AreaValidation subscribers are
 * forwarded to the action definition dialog.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

using Torvodex.onVision.ObjectModel.DrawObjects;

using Torvodex.onVision.Forms;
using Torvodex.onVision.SpreadSheetDialogs;
using Torvodex.onVision.SpreadsheetDialogs.Actions;
using Torvodex.onVision.SpreadsheetDialogs.Common;

using Torvodex.Reporting.Common;
using Torvodex.Reporting.Controls;

using Torvodex.Common.ObjectModel;
using AlnoLix.ObjectModel;
using Torvodex.onVision.SpreadsheetDialogs.Resources;

namespace Torvodex.onVision.SpreadsheetDialogs
{
    public class ButtonTabControl : System.Windows.Forms.UserControl
    {
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.Button buttonPickListMan;
        private System.Windows.Forms.RadioButton radioButtonJump;
        private System.Windows.Forms.RadioButton radioButtonPickList;
        private System.Windows.Forms.RadioButton radioButtonRecalc;
        private System.Windows.Forms.RadioButton radioButtonNoAction;
        private System.Windows.Forms.Button buttonJumpDef;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Button buttonStringTable;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox textBoxCaption;
        private System.Windows.Forms.ErrorProvider error;

        /// <summary>
        /// The button being edited. Mode, caption link, pick list and actions change on this object
        /// immediately, not only when the parent collects data.
        /// </summary>
        private DrawButtonObject drawButtonObject;
        /// <summary>
        /// The owning properties dialog, which supplies connection, session and engine and raises
        /// GetData.
        /// </summary>
        private ObjectPropertiesDialog parent;
        private System.Windows.Forms.CheckBox cbExecuteWriteback;
        private System.Windows.Forms.GroupBox gbExecuteWriteback;
        private System.Windows.Forms.TextBox textBoxName;
        private System.Windows.Forms.Label label2;
        /// <summary>
        /// Backing delegate for AreaValidation, read by buttonJumpDef_Click when it opens the
        /// action dialog.
        /// </summary>
        private EventHandler<AreaEventArgs> areaValidation;
        public event EventHandler<AreaEventArgs> AreaValidation
        {
            add
            {
                // Lock-free update: it retries when another thread replaced the delegate between
                // the snapshot and CompareExchange. The same loop with Delegate.Remove is used
                // below.
                EventHandler<AreaEventArgs> snapShot = areaValidation;
                EventHandler<AreaEventArgs> wasCapturedBy;
                do
                {
                    wasCapturedBy = snapShot;
                    snapShot = System.Threading.Interlocked.CompareExchange(ref areaValidation, (EventHandler<AreaEventArgs>)Delegate.Combine(wasCapturedBy, value), wasCapturedBy);
                } while (snapShot != wasCapturedBy);
            }
            remove
            {
                EventHandler<AreaEventArgs> snapShot = areaValidation;
                EventHandler<AreaEventArgs> wasCapturedBy;
                do
                {
                    wasCapturedBy = snapShot;
                    snapShot = System.Threading.Interlocked.CompareExchange(ref areaValidation, (EventHandler<AreaEventArgs>)Delegate.Remove(wasCapturedBy, value), wasCapturedBy);
                } while (snapShot != wasCapturedBy);
            }
        }
        /// <summary> 
        /// Erforderliche Designervariable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        public ButtonTabControl(DrawButtonObject obj, ObjectPropertiesDialog parent)
        {
            this.parent = parent;
            InitializeComponent();

            this.drawButtonObject = obj;

            // From here on, parent_GetData runs whenever the parent collects data.
            parent.GetData += new GetDataDelegate(parent_GetData);


            this.textBoxName.Text = this.drawButtonObject.Data.Name;

            // Must exist before the switch below, because setting Checked raises CheckedChanged
            // and those handlers call error.SetError.
            this.error = new System.Windows.Forms.ErrorProvider((ContainerControl)this);
            this.error.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.BlinkIfDifferentError;
            this.error.SetIconAlignment(this.buttonPickListMan, ErrorIconAlignment.MiddleLeft);
            this.error.SetIconAlignment(this.buttonJumpDef, ErrorIconAlignment.MiddleLeft);
            this.cbExecuteWriteback.Checked = this.drawButtonObject.Data.ExecuteWriteback;

            // The handler of the checked button writes the same mode back. A mode outside these
            // four cases leaves every radio button unchecked.
            switch (drawButtonObject.Data.ButtonMode)
            {
                case ButtonMode.NoAction: radioButtonNoAction.Checked = true; break;
                case ButtonMode.Recalc: radioButtonRecalc.Checked = true; break;
                case ButtonMode.Jump: radioButtonJump.Checked = true; break;
                case ButtonMode.PickList: radioButtonPickList.Checked = true; break;
            }

            this.textBoxCaption.Text = this.drawButtonObject.Data.Caption;
            // Only affects whether the pick list radio button can be clicked. A stored PickList
            // mode is still shown as checked above.
            this.EnablePickList(this.drawButtonObject.EnablePickListButton);
        }

        /// <summary> 
        /// Die verwendeten Ressourcen bereinigen.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Vom Komponenten-Designer generierter Code
        /// <summary> 
        /// Erforderliche Methode für die Designerunterstützung. 
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ButtonTabControl));
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.buttonPickListMan = new System.Windows.Forms.Button();
            this.radioButtonJump = new System.Windows.Forms.RadioButton();
            this.radioButtonPickList = new System.Windows.Forms.RadioButton();
            this.radioButtonRecalc = new System.Windows.Forms.RadioButton();
            this.radioButtonNoAction = new System.Windows.Forms.RadioButton();
            this.buttonJumpDef = new System.Windows.Forms.Button();
            this.cbExecuteWriteback = new System.Windows.Forms.CheckBox();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.buttonStringTable = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.textBoxCaption = new System.Windows.Forms.TextBox();
            this.gbExecuteWriteback = new System.Windows.Forms.GroupBox();
            this.textBoxName = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.groupBox2.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.gbExecuteWriteback.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.buttonPickListMan);
            this.groupBox2.Controls.Add(this.radioButtonJump);
            this.groupBox2.Controls.Add(this.radioButtonPickList);
            this.groupBox2.Controls.Add(this.radioButtonRecalc);
            this.groupBox2.Controls.Add(this.radioButtonNoAction);
            this.groupBox2.Controls.Add(this.buttonJumpDef);
            this.groupBox2.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.TabStop = false;
            // 
            // buttonPickListMan
            // 
            resources.ApplyResources(this.buttonPickListMan, "buttonPickListMan");
            this.buttonPickListMan.Name = "buttonPickListMan";
            this.buttonPickListMan.Click += new System.EventHandler(this.buttonPickListMan_Click);
            // 
            // radioButtonJump
            // 
            resources.ApplyResources(this.radioButtonJump, "radioButtonJump");
            this.radioButtonJump.Name = "radioButtonJump";
            this.radioButtonJump.CheckedChanged += new System.EventHandler(this.radioButtonJump_CheckedChanged);
            // 
            // radioButtonPickList
            // 
            resources.ApplyResources(this.radioButtonPickList, "radioButtonPickList");
            this.radioButtonPickList.Name = "radioButtonPickList";
            this.radioButtonPickList.CheckedChanged += new System.EventHandler(this.radioButtonPickList_CheckedChanged);
            // 
            // radioButtonRecalc
            // 
            resources.ApplyResources(this.radioButtonRecalc, "radioButtonRecalc");
            this.radioButtonRecalc.Name = "radioButtonRecalc";
            this.radioButtonRecalc.CheckedChanged += new System.EventHandler(this.radioButtonRecalc_CheckedChanged);
            // 
            // radioButtonNoAction
            // 
            resources.ApplyResources(this.radioButtonNoAction, "radioButtonNoAction");
            this.radioButtonNoAction.Name = "radioButtonNoAction";
            this.radioButtonNoAction.CheckedChanged += new System.EventHandler(this.radioButtonNoAction_CheckedChanged);
            // 
            // buttonJumpDef
            // 
            resources.ApplyResources(this.buttonJumpDef, "buttonJumpDef");
            this.buttonJumpDef.Name = "buttonJumpDef";
            this.buttonJumpDef.Click += new System.EventHandler(this.buttonJumpDef_Click);
            // 
            // cbExecuteWriteback
            // 
            resources.ApplyResources(this.cbExecuteWriteback, "cbExecuteWriteback");
            this.cbExecuteWriteback.Name = "cbExecuteWriteback";
            this.cbExecuteWriteback.UseVisualStyleBackColor = true;
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.buttonStringTable);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Controls.Add(this.textBoxCaption);
            this.groupBox1.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // buttonStringTable
            // 
            resources.ApplyResources(this.buttonStringTable, "buttonStringTable");
            this.buttonStringTable.Name = "buttonStringTable";
            this.buttonStringTable.Click += new System.EventHandler(this.buttonStringTable_Click);
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // textBoxCaption
            // 
            resources.ApplyResources(this.textBoxCaption, "textBoxCaption");
            this.textBoxCaption.Name = "textBoxCaption";
            this.textBoxCaption.KeyDown += new System.Windows.Forms.KeyEventHandler(this.textBoxCaption_KeyDown);
            this.textBoxCaption.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.textBoxCaption_KeyPress);
            // 
            // gbExecuteWriteback
            // 
            this.gbExecuteWriteback.Controls.Add(this.cbExecuteWriteback);
            resources.ApplyResources(this.gbExecuteWriteback, "gbExecuteWriteback");
            this.gbExecuteWriteback.Name = "gbExecuteWriteback";
            this.gbExecuteWriteback.TabStop = false;
            // 
            // textBoxName
            // 
            resources.ApplyResources(this.textBoxName, "textBoxName");
            this.textBoxName.Name = "textBoxName";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // ButtonTabControl
            // 
            this.Controls.Add(this.textBoxName);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.gbExecuteWriteback);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.groupBox1);
            this.Name = "ButtonTabControl";
            resources.ApplyResources(this, "$this");
            this.Load += new System.EventHandler(this.ButtonTabControl_Load);
            this.groupBox2.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.gbExecuteWriteback.ResumeLayout(false);
            this.gbExecuteWriteback.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        /// <summary>
        /// Repeats the constructor setup when the control loads and replaces the error provider.
        /// </summary>
        private void ButtonTabControl_Load(object sender, System.EventArgs e)
        {
            // Builds a fresh provider with the same settings. Later SetError calls go to this
            // instance.
            this.error = new System.Windows.Forms.ErrorProvider((ContainerControl)this);
            this.error.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.BlinkIfDifferentError;
            this.error.SetIconAlignment(this.buttonPickListMan, ErrorIconAlignment.MiddleLeft);
            this.error.SetIconAlignment(this.buttonJumpDef, ErrorIconAlignment.MiddleLeft);

            // Setting Checked on an already checked button raises no CheckedChanged, so this only
            // matters if the mode changed after construction.
            switch (drawButtonObject.Data.ButtonMode)
            {
                case ButtonMode.NoAction: radioButtonNoAction.Checked = true; break;
                case ButtonMode.Recalc: radioButtonRecalc.Checked = true; break;
                case ButtonMode.Jump: radioButtonJump.Checked = true; break;
                case ButtonMode.PickList: radioButtonPickList.Checked = true; break;
            }

            this.textBoxCaption.Text = this.drawButtonObject.Data.Caption;
        }

        /// <summary>
        /// Touches only the radio button. buttonPickListMan's state is driven by
        /// radioButtonPickList_CheckedChanged.
        /// </summary>
        public void EnablePickList(bool enable)
        {
            this.radioButtonPickList.Enabled = enable;
        }

        #region EventHandler
        private void buttonStringTable_Click(object sender, System.EventArgs e)
        {
            StringTableForm dialog = new StringTableForm(parent.Connection, StringTableMode.SelectString);
            Torvodex.Common.ObjectModel.IStrings stringRepos = (Torvodex.Common.ObjectModel.IStrings)this.parent.Session.Connection.Connection.CommonSubSystem.Strings;
            // Finds the string currently linked by TextGuid so the dialog opens on it. When the
            // lookup gives null, nothing is preselected.
            Torvodex.Common.ObjectModel.IString currString = ((IRepositoryObjects<Torvodex.Common.ObjectModel.IString>)stringRepos)[this.drawButtonObject.Data.TextGuid];

            if (currString != null)
            {
                dialog.SelectedString = currString;
            }

            // OK with a selection links the string ID and copies its localized text as caption. OK
            // without a selection unlinks it and empties the caption. Cancel changes nothing.
            if (dialog.ShowDialog() == DialogResult.OK)
            {
                if (dialog.SelectedString != null)
                {
                    this.drawButtonObject.Data.TextGuid = ((IRepositoryObject)dialog.SelectedString).ID;
                    this.drawButtonObject.Data.Caption = dialog.SelectedString.LocalizedText;
                    textBoxCaption.Text = this.drawButtonObject.Data.Caption;
                }
                else
                {
                    this.drawButtonObject.Data.TextGuid = Guid.Empty;
                    this.drawButtonObject.Data.Caption = "";
                    textBoxCaption.Text = this.drawButtonObject.Data.Caption;
                }
            }
        }




        private void buttonPickListMan_Click(object sender, System.EventArgs e)
        {
            string picklist = drawButtonObject.Data.PickListDefinition;

            // picklist is passed by ref and holds the dialog's result afterwards.
            parent.Session.Application.Callbacks.GetSpreadsheetCallback(parent.EngineID.Engine).ShowPickListDialog(ref picklist, true);

            // An empty result keeps the previous definition and leaves any error icon in place.
            if (picklist.Length > 0)
            {
                drawButtonObject.Data.PickListDefinition = picklist;
                error.SetError(buttonPickListMan, "");
            }
        }





        private void buttonJumpDef_Click(object sender, System.EventArgs e)
        {
            ActionDefinitionForm actionDef = null;
            bool insertStandardAction = false;

            // With no action list yet, one is created for the button at cell 0/0, seeded with a
            // default Jump action and marked modified.
            if (drawButtonObject.Actions == null)
            {
                drawButtonObject.Actions = new ActionsList(parent.Connection, parent.EngineID, ActionHolders.Button);
                drawButtonObject.Actions.CellColumn = 0;
                drawButtonObject.Actions.CellRow = 0;

                IAction action = drawButtonObject.Actions.CreateAction(ActionTypes.Jump, parent.EngineContext.ActualReport);
                drawButtonObject.Actions.AddAction(action);
                drawButtonObject.Actions.IsModified = true;

                // Marks the list as created by this click, so the dialog shows it as new and a
                // cancel can discard it.
                insertStandardAction = true;
            }

            // Forwarding binds to the AreaValidation delegate as it is now. Handlers added to
            // AreaValidation later do not reach this dialog.
            actionDef = new ActionDefinitionForm(parent.Connection, parent.EngineID, drawButtonObject.Actions);
            if (insertStandardAction)
            {
                actionDef.CaptionAsNewAction = true;
            }

            //Kapseln der Action. Event vom ParentDialog durchreichen.
            if (areaValidation != null)
                actionDef.AreaValidation += new EventHandler<AreaEventArgs>(this.areaValidation.Invoke);

            if (actionDef.ShowDialog() == DialogResult.OK)
            {
                // If the user deleted every action and confirmed, Actions is reset to null.
                // parent_GetData then reports the missing jump definition.
                if (drawButtonObject.Actions.Count > 0)
                {
                    error.SetError(buttonJumpDef, "");
                }
                else
                {
                    error.SetError(buttonJumpDef, Strings.ACTIONS_ERROR_NOACTIONDEFINED);
                    drawButtonObject.Actions = null;
                }
            }
            else if (insertStandardAction)
            {
                drawButtonObject.Actions = null;
            }

        }

        private void radioButtonNoAction_CheckedChanged(object sender, System.EventArgs e)
        {
            // CheckedChanged fires for both the button losing the check and the one gaining it, so
            // only the checked one writes the mode.
            if (radioButtonNoAction.Checked)
            {
                drawButtonObject.Data.ButtonMode = ButtonMode.NoAction;

                error.SetError(buttonJumpDef, "");
                error.SetError(buttonPickListMan, "");
            }
        }

        private void radioButtonRecalc_CheckedChanged(object sender, System.EventArgs e)
        {
            if (radioButtonRecalc.Checked)
            {
                drawButtonObject.Data.ButtonMode = ButtonMode.Recalc;

                error.SetError(buttonJumpDef, "");
                error.SetError(buttonPickListMan, "");
            }
        }

        private void radioButtonPickList_CheckedChanged(object sender, System.EventArgs e)
        {
            // Selecting PickList clears only the jump error; the pick list error is kept until a
            // definition exists.
            if (radioButtonPickList.Checked)
            {
                drawButtonObject.Data.ButtonMode = ButtonMode.PickList;
                error.SetError(buttonJumpDef, "");
            }

            // Runs on check and on uncheck, so the definition button is disabled as soon as
            // another mode is chosen.
            this.buttonPickListMan.Enabled = this.radioButtonPickList.Checked;
        }

        private void radioButtonJump_CheckedChanged(object sender, System.EventArgs e)
        {
            if (radioButtonJump.Checked)
            {
                drawButtonObject.Data.ButtonMode = ButtonMode.Jump;
                error.SetError(buttonPickListMan, "");
            }

            // Same pattern as pick list: the jump definition button follows this radio button in
            // both directions.
            this.buttonJumpDef.Enabled = this.radioButtonJump.Checked;
        }
        #endregion

        private void parent_GetData(object sender, GetDataEventArgs e)
        {
            // Compares the typed name against the current name through the engine callback. A
            // conflict shows a message and flags the name tab.
            if (!parent.EngineContext.Callback.CheckObjectName(textBoxName.Text, this.drawButtonObject.Data.Name))
            {
                ((Torvodex.Common.Controls.IMessages)parent.Connection.Parent.Messages).Error(Strings.APPEARANCETABCTRL_OBJECTNAMEINUSE);
                e.ErrorTab = 1;
            }

            // Also enforces the unique-name rules with a limit of 50 characters.
            if (!UniqueNameValidator.IsValid(parent.Connection.Parent.Messages, textBoxName.Text, 50, UniqueNameType.Original))
                e.ErrorTab = 1;

            if (e.ErrorTab == 1)
            {
                textBoxName.Focus();
                textBoxName.SelectAll();
            }

            // The name is committed only when neither name check failed, so a rejected name leaves
            // the old one on the button.
            if (e.ErrorTab != 1)
                this.drawButtonObject.Data.Name = textBoxName.Text;

            this.drawButtonObject.Data.Caption = textBoxCaption.Text;

            // A definition error here overwrites ErrorTab, so a name error already found is
            // reported as 0; the else branch keeps a name error.
            if (drawButtonObject.Data.ButtonMode == ButtonMode.PickList && drawButtonObject.Data.PickListDefinition.Length == 0)
            {
                error.SetError(buttonPickListMan, "");
                error.SetError(buttonPickListMan, Strings.BTNPROPDLG_ERROR_NOPICKDEF);
                e.ErrorTab = 0;
            }
            else if (drawButtonObject.Data.ButtonMode == ButtonMode.Jump && drawButtonObject.Actions == null)
            {
                error.SetError(buttonJumpDef, "");
                error.SetError(buttonJumpDef, Strings.BTNPROPDLG_ERROR_NOJUMPDEF);
                e.ErrorTab = 0;
            }
            else
            {
                if(drawButtonObject.Data.TextGuid == Guid.Empty)
                {
                    drawButtonObject.Data.Caption = textBoxCaption.Text;
                }


                // For example, a button switched from PickList to Jump loses its stored definition
                // here and needs a new one if switched back.
                if (drawButtonObject.Data.ButtonMode != ButtonMode.PickList) // Löschen, wenn Mode gewechselt wird!
                    drawButtonObject.Data.PickListDefinition = "";

                if (e.ErrorTab != 1)
                    e.ErrorTab = -1;
            }
            // Write-back is stored only while the checkbox is enabled. A disabled checkbox always
            // stores false.
            if (this.cbExecuteWriteback.Enabled)
            {
                this.drawButtonObject.Data.ExecuteWriteback = this.cbExecuteWriteback.Checked;
            }
            else
            {
                this.drawButtonObject.Data.ExecuteWriteback = false;
            }

        }

        private void textBoxCaption_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            // A backspace with the caret at position 0 keeps the string table link. Any other
            // typed key unlinks the caption so the typed text is kept.
            if (e.KeyChar.Equals('\b') && textBoxCaption.SelectionStart == 0) return;

            drawButtonObject.Data.TextGuid = Guid.Empty;
        }

        private void textBoxCaption_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            // Delete raises no KeyPress, so it is handled here. It unlinks the caption unless the
            // caret is at the end of the text.
            if (e.KeyCode == Keys.Delete && textBoxCaption.SelectionStart != textBoxCaption.TextLength)
            {
                drawButtonObject.Data.TextGuid = Guid.Empty;
            }

        }

    }
}
