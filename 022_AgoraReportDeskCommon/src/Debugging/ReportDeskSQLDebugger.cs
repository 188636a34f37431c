using System;
using System.Drawing;
using System.Windows.Forms;

namespace Agora.ReportDesk.Common.Debugging
{
	/// <summary>
	/// Shows an SQL statement before it is run, so that it can be accepted (as edited), ignored
	/// (run as it was) or aborted.
	/// </summary>
	public sealed class ReportDeskSQLDebugger : Form
	{
		private readonly TextBox txtSQL = new TextBox();
		private readonly Label lblMessage = new Label();
		private ReportDeskSQLDebuggerReturnStates _state = ReportDeskSQLDebuggerReturnStates.Abort;

		private ReportDeskSQLDebugger(string sql, string title, string message)
		{
			Text = title;
			ClientSize = new Size(600, 360);
			StartPosition = FormStartPosition.CenterScreen;

			lblMessage.Text = message;
			lblMessage.Dock = DockStyle.Top;
			lblMessage.Height = 30;

			txtSQL.Multiline = true;
			txtSQL.ScrollBars = ScrollBars.Both;
			txtSQL.Dock = DockStyle.Fill;
			txtSQL.Text = sql;

			FlowLayoutPanel buttons = new FlowLayoutPanel();
			buttons.Dock = DockStyle.Bottom;
			buttons.Height = 36;
			buttons.FlowDirection = FlowDirection.RightToLeft;
			buttons.Controls.Add(MakeButton("Abort", ReportDeskSQLDebuggerReturnStates.Abort));
			buttons.Controls.Add(MakeButton("Ignore", ReportDeskSQLDebuggerReturnStates.Ignore));
			buttons.Controls.Add(MakeButton("Accept", ReportDeskSQLDebuggerReturnStates.Accept));

			Controls.Add(txtSQL);
			Controls.Add(buttons);
			Controls.Add(lblMessage);
		}

		private Button MakeButton(string text, ReportDeskSQLDebuggerReturnStates state)
		{
			Button b = new Button();
			b.Text = text;
			b.Click += delegate { _state = state; Close(); };
			return b;
		}

		/// <summary>
		/// Returns the statement to run: the edited one on Accept, the original one on Ignore;
		/// Abort (or closing the window) throws.
		/// </summary>
		public static string ShowDialog(string sql, string title, string message)
		{
			using (ReportDeskSQLDebugger dlg = new ReportDeskSQLDebugger(sql, title, message))
			{
				dlg.ShowDialog();
				switch (dlg._state)
				{
					case ReportDeskSQLDebuggerReturnStates.Accept:
						return dlg.txtSQL.Text;
					case ReportDeskSQLDebuggerReturnStates.Ignore:
						return sql;
					default:
						throw new Exception("SQL Statement Aborted");
				}
			}
		}
	}
}
