/*
 * Shows one list's actions, each followed by its parameters as indented name and value rows.
 * Removing is deferred: the Remove button only records the action in a pending set and redraws the
 * list without it, so the ActionsList itself is changed only when OK succeeds and stays untouched
 * on Cancel. OK collects the errors of all actions not marked for removal, shows the first message
 * and keeps the dialog open; without errors it applies the removals and closes with OK.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Torvodex.onVision.SpreadSheetDialogs;
using Torvodex.onVision.SpreadsheetDialogs.Common;
using Torvodex.onVision.SpreadsheetDialogs.Resources;
using Torvodex.Reporting.Base;
using Torvodex.Reporting.Common;

namespace Torvodex.onVision.SpreadsheetDialogs.Actions
{
    /// <summary>
    /// Shows the actions of a list with their parameters; the user may remove actions. OK keeps the
    /// dialog open while a parameter reports an error (shown under the list).
    /// </summary>
    public class ActionDefinitionForm : Form
    {
        private readonly IApplicationConnection _connection;
        private readonly EngineContextID _engineContext;
        private readonly ActionsList _actions;
        /// <summary>
        /// Actions marked for removal; they stay in the list until OK applies them.
        /// </summary>
        private readonly List<IAction> _removed = new List<IAction>();

        private readonly ListView listActions = new ListView();
        private readonly Button buttonRemove = new Button();
        private readonly Button buttonOK = new Button();
        private readonly Button buttonCancel = new Button();
        private readonly Label labelError = new Label();

        /// <summary>Raised where a parameter names a cell area, to have the engine check it.</summary>
        public event EventHandler<AreaEventArgs> AreaValidation;

        public ActionDefinitionForm(IApplicationConnection connection, EngineContextID engineContext, ActionsList actions)
        {
            _connection = connection;
            _engineContext = engineContext;
            _actions = actions;

            Text = Strings.ACTIONS_DEFINITION_CAPTION;
            ClientSize = new Size(420, 300);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = false;
            MaximizeBox = false;

            listActions.View = View.Details;
            listActions.FullRowSelect = true;
            listActions.HideSelection = false;
            // Two untitled columns: the action or parameter name and the parameter value.
            listActions.Columns.Add(String.Empty, 180);
            listActions.Columns.Add(String.Empty, 200);
            listActions.SetBounds(10, 10, 400, 200);

            buttonRemove.Text = Strings.ACTIONS_DEFINITION_REMOVE;
            buttonRemove.SetBounds(10, 218, 90, 25);
            buttonRemove.Click += new EventHandler(buttonRemove_Click);

            labelError.SetBounds(110, 218, 300, 40);
            labelError.ForeColor = Color.Red;

            buttonOK.Text = Strings.BUTTON_OK;
            buttonOK.SetBounds(240, 265, 80, 25);
            buttonOK.Click += new EventHandler(buttonOK_Click);
            buttonCancel.Text = Strings.BUTTON_CANCEL;
            // The Cancel button closes the dialog by its DialogResult alone, with no handler;
            // CancelButton maps Escape to it.
            buttonCancel.DialogResult = DialogResult.Cancel;
            buttonCancel.SetBounds(330, 265, 80, 25);

            Controls.AddRange(new Control[] { listActions, buttonRemove, labelError, buttonOK, buttonCancel });
            // Enter triggers OK's Click; as buttonOK has no DialogResult of its own, the dialog
            // stays open until the handler sets one.
            AcceptButton = buttonOK;
            CancelButton = buttonCancel;

            FillList();
        }

        /// <summary>Titles the dialog as the definition of a new action.</summary>
        public bool CaptionAsNewAction
        {
            get { return Text == Strings.ACTIONS_DEFINITION_CAPTION_NEW; }
            set { Text = value ? Strings.ACTIONS_DEFINITION_CAPTION_NEW : Strings.ACTIONS_DEFINITION_CAPTION; }
        }

        public ActionsList Actions
        {
            get { return _actions; }
        }

        /// <summary>One row per action, followed by one indented row per parameter (name, value).</summary>
        private void FillList()
        {
            // Rebuilt from scratch on each call, so removed actions simply vanish.
            listActions.Items.Clear();
            foreach (IAction action in _actions)
            {
                if (_removed.Contains(action))
                    continue;
                ListViewItem item = new ListViewItem(new string[] { action.ToString(), String.Empty });
                // The action row and all of its parameter rows carry the action as Tag, so
                // selecting a parameter row and pressing Remove marks the whole action.
                item.Tag = action;
                listActions.Items.Add(item);
                foreach (ActionParameter p in action.Settings)
                {
                    // A null value shows as an empty cell; the leading spaces indent parameters
                    // under their action.
                    ListViewItem sub = new ListViewItem(new string[] { "    " + p.Name, p.Value ?? String.Empty });
                    sub.Tag = action;
                    listActions.Items.Add(sub);
                }
            }
        }

        private void buttonRemove_Click(object sender, EventArgs e)
        {
            // No selection does nothing.
            if (listActions.SelectedItems.Count == 0)
                return;
            IAction action = (IAction)listActions.SelectedItems[0].Tag;
            if (!_removed.Contains(action))
                _removed.Add(action);
            FillList();
        }

        /// <summary>Checks the remaining actions; only without errors are the removals applied and the dialog closed.</summary>
        private void buttonOK_Click(object sender, EventArgs e)
        {
            // Stays null until a parameter reports an error and creates the list.
            List<ErrorInfo> errors = null;
            foreach (IAction action in _actions)
            {
                if (!_removed.Contains(action))
                    action.GetErrorInfo(ref errors, false);
            }
            // Both null and empty mean no parameter reported anything.
            if (errors != null && errors.Count > 0)
            {
                // Only the first error is shown; the others wait until it is corrected and OK is
                // pressed again.
                labelError.Text = errors[0].Message;
                return;
            }
            // Removals take effect only here, after validation; RemoveAction also marks the list
            // modified.
            foreach (IAction action in _removed)
                _actions.RemoveAction(action);
            // Setting DialogResult closes the modal dialog with OK.
            DialogResult = DialogResult.OK;
        }
    }
}
