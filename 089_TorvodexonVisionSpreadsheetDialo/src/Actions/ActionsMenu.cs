using System;
using System.Drawing;
using System.Windows.Forms;

namespace Torvodex.onVision.SpreadsheetDialogs.Actions
{
    /// <summary>
    /// Which entry of the actions (jump) menu was chosen; -1 when the menu closed without a choice.
    /// </summary>
    public class JumpMenuClosedEventArgs : EventArgs
    {
        private readonly int _selectedIndex;

        public JumpMenuClosedEventArgs(int selectedIndex)
        {
            _selectedIndex = selectedIndex;
        }

        public int SelectedIndex
        {
            get { return _selectedIndex; }
        }
    }

    /// <summary>
    /// The pop-up menu of a cell's or button's actions: one entry per line of items, shown at a
    /// screen point; Closed tells which entry was chosen.
    /// </summary>
    public class ActionsMenu
    {
        private readonly ContextMenuStrip _menu = new ContextMenuStrip();
        private int _selectedIndex = -1;
        private bool _closedByClick;

        public event EventHandler<JumpMenuClosedEventArgs> Closed;

        public ActionsMenu()
        {
            _menu.ItemClicked += new ToolStripItemClickedEventHandler(OnItemClicked);
            _menu.Closed += new ToolStripDropDownClosedEventHandler(OnMenuClosed);
        }

        public ContextMenuStrip Menu
        {
            get { return _menu; }
        }

        /// <summary>Shows the entries (items: one per line) at the screen point x, y.</summary>
        public void Show(string items, int x, int y)
        {
            _menu.Items.Clear();
            _selectedIndex = -1;
            _closedByClick = false;
            foreach (string line in (items ?? String.Empty).Replace("\r", "").Split('\n'))
            {
                if (line.Length > 0)
                    _menu.Items.Add(line).Click += OnItemClick;
            }
            _menu.Show(new Point(x, y));
        }

        private void OnItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            Choose(e.ClickedItem);
        }

        /// <summary>The item's own Click: Mono's menu closes, and raises no ItemClicked, before it.</summary>
        private void OnItemClick(object sender, EventArgs e)
        {
            Choose((ToolStripItem)sender);
        }

        private void Choose(ToolStripItem item)
        {
            _selectedIndex = _menu.Items.IndexOf(item);
            // Where the menu closed before the click was told, Closed is raised now.
            if (_closedByClick)
                RaiseClosed();
        }

        private void OnMenuClosed(object sender, ToolStripDropDownClosedEventArgs e)
        {
            // Closed by a click that is not told yet: Closed waits for it.
            _closedByClick = e.CloseReason == ToolStripDropDownCloseReason.ItemClicked && _selectedIndex < 0;
            if (!_closedByClick)
                RaiseClosed();
        }

        private void RaiseClosed()
        {
            _closedByClick = false;
            if (Closed != null)
                Closed(this, new JumpMenuClosedEventArgs(_selectedIndex));
        }
    }
}
