/*
 * A dialog that asks how an alert task publishes a workbook: whether to extract drill paths, or
 * one given drill path, and whether to keep the last publish under an archive name. The
 * two-argument constructor passes a null drill path, meaning drill paths in general, and leaves
 * that box unchecked. The properties read the controls, so they are meant to be read after the
 * dialog closes.
 */
using System;
using System.Windows.Forms;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;

namespace Agora.ReportDesk.Documents.Executive.Forms
{
	/// <summary>
	/// Asks how an alert task publishes a workbook: its primary sheets or a drill path, and whether
	/// the last publish is kept under an archive name.
	/// </summary>
	public class frmAlertScheduleTaskBuilder : Form
	{
		private CheckBox chkDrillPaths = new CheckBox();
		private CheckBox chkSaveLast = new CheckBox();
		private TextBox txtArchiveName = new TextBox();
		private string _drillPath;

		public frmAlertScheduleTaskBuilder(ReportDeskExecutiveDocument handler, ReportDeskNode node, ReportDeskUser user)
			: this(null, handler, node, user)
		{
		}

		public frmAlertScheduleTaskBuilder(string drillPath, ReportDeskExecutiveDocument handler, ReportDeskNode node, ReportDeskUser user)
		{
			_drillPath = drillPath;
			Text = node.Title;
			// With a given drill path, the box names it and starts checked.
			chkDrillPaths.Text = drillPath == null ? "Extract drill paths" : "Extract drill path " + drillPath;
			chkDrillPaths.Checked = drillPath != null;
			chkSaveLast.Text = "Keep the last publish as an archive named";
			txtArchiveName.Text = "Auto Archive";
			Button ok = new Button();
			ok.Text = "OK";
			ok.DialogResult = DialogResult.OK;
			Button cancel = new Button();
			cancel.Text = "Cancel";
			cancel.DialogResult = DialogResult.Cancel;
			Control[] controls = { chkDrillPaths, chkSaveLast, txtArchiveName, ok, cancel };
			for (int i = 0; i < controls.Length; i++)
			{
				// Stacks the controls 28 pixels apart, at 8, 36, 64, 92 and 120.
				controls[i].SetBounds(8, 8 + i * 28, 280, 24);
				Controls.Add(controls[i]);
			}
			// Enter and Escape map to OK and Cancel, whose dialog results close the form.
			AcceptButton = ok;
			CancelButton = cancel;
			// Translation is requested after every control has been added and given its text.
			handler.FireRequestEngineFormTranslation(this);
		}

		public bool ExtractDrillPaths
		{
			get { return chkDrillPaths.Checked; }
		}

		public string DrillPath
		{
			// Null when the box is unchecked, and also when no drill path was given.
			get { return chkDrillPaths.Checked ? _drillPath : null; }
		}

		public bool SaveLast
		{
			get { return chkSaveLast.Checked; }
		}

		public string ArchiveName
		{
			// The name is returned even when SaveLast is unchecked.
			get { return txtArchiveName.Text; }
		}
	}
}
