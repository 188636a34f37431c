/*
 * Builds a form with a docked panel of check boxes, one for each ExecutiveDebugModes switch. Each
 * box shows the switch's value when the form is built and writes back to the singleton as soon as
 * it changes, with no OK step. GetDebugPanel hands out the panel so it can be hosted elsewhere.
 */
using System;
using System.Windows.Forms;

namespace Agora.ReportDesk.Documents.Executive.Debug
{
	/// <summary>
	/// The Executive handler's debug panel: one check box for each of the ExecutiveDebugModes.
	/// </summary>
	public class frmDebug : Form
	{
		private Panel panel1 = new Panel();

		public frmDebug()
		{
			panel1.Dock = DockStyle.Fill;
			AddMode("Leave temporary publishing data", ExecutiveDebugModes.Instance.LeaveTempData, delegate(bool value) { ExecutiveDebugModes.Instance.LeaveTempData = value; });
			AddMode("Leave temporary publish options data", ExecutiveDebugModes.Instance.LeaveTempPublishOptionsData, delegate(bool value) { ExecutiveDebugModes.Instance.LeaveTempPublishOptionsData = value; });
			AddMode("Log publishing", ExecutiveDebugModes.Instance.LogPublishing, delegate(bool value) { ExecutiveDebugModes.Instance.LogPublishing = value; });
			Controls.Add(panel1);
		}

		private void AddMode(string text, bool value, Action<bool> set)
		{
			CheckBox box = new CheckBox();
			box.Text = text;
			box.Checked = value;
			box.AutoSize = true;
			// Each box goes below the ones already added: 8, 32, then 56 pixels from the top.
			box.Top = 8 + panel1.Controls.Count * 24;
			box.Left = 8;
			// The handler captures this box and its setter, so each box writes only its own
			// switch.
			box.CheckedChanged += delegate { set(box.Checked); };
			panel1.Controls.Add(box);
		}

		public Panel GetDebugPanel()
		{
			return panel1;
		}
	}
}
