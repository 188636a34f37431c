// Stand-in for the Microsoft Management Console (MMC), the host program that loads the repository
// administration snap-in; it is not rebuilt. This plain window does the console's part for a
// snap-in's pieces: it shows one result view and offers the snap-in's actions in a menu.
using System;
using System.Windows.Forms;

namespace Microsoft.ManagementConsole
{
	public class MmcConsole : Form
	{
		private readonly MenuStrip m_Menu = new MenuStrip();
		private readonly ToolStripMenuItem m_Actions = new ToolStripMenuItem("Action");

		public MmcConsole(string title)
		{
			Text = title;
			Width = 900;
			Height = 600;
			m_Menu.Items.Add(m_Actions);
			MainMenuStrip = m_Menu;
			Controls.Add(m_Menu);
		}

		/// <summary>Shows the view in the console's result pane.</summary>
		public void ShowView(Control view)
		{
			view.Dock = DockStyle.Fill;
			Controls.Add(view);
			view.BringToFront();
		}

		/// <summary>Adds an entry to the Action menu.</summary>
		public void AddAction(string text, Action action)
		{
			m_Actions.DropDownItems.Add(text, null, (s, e) => action());
		}
	}
}
