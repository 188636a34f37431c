/*
 * Shows the actions menu twice on one instance and checks that Closed fires once per closing,
 * naming the clicked entry's index or -1 when the menu closes without a choice.
 */
using System.Windows.Forms;
using NUnit.Framework;
using Torvodex.onVision.SpreadsheetDialogs.Actions;

namespace Torvodex.onVision.SpreadsheetDialogs.Tests
{
    /// <summary>The actions (jump) menu of a cell, shown on screen (under Xvfb).</summary>
    [TestFixture]
    public class ActionsMenuTests
    {
        [Test]
        public void ClosedNamesTheClickedEntryOrNoneWhenDismissed()
        {
            ActionsMenu menu = new ActionsMenu();
            int closed = 0;
            // Starting at -2 tells a reported -1 apart from no event at all.
            int index = -2;
            menu.Closed += (s, e) => { closed++; index = e.SelectedIndex; };

            // The empty line yields no entry, so Margin is index 2; DoEvents lets the close run
            // before the asserts.
            menu.Show("Sales\r\nCosts\r\n\r\nMargin", 20, 20);
            Assert.AreEqual(3, menu.Menu.Items.Count, "one entry per non-empty line");
            menu.Menu.Items[2].PerformClick();
            System.Windows.Forms.Application.DoEvents();
            Assert.AreEqual(1, closed);
            Assert.AreEqual(2, index);

            menu.Show("Sales\nCosts", 20, 20);
            menu.Menu.Close();
            System.Windows.Forms.Application.DoEvents();
            Assert.AreEqual(2, closed);
            Assert.AreEqual(-1, index, "a menu closed without a choice names no entry");
        }
    }
}
