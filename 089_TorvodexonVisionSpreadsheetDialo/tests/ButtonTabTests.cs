/*
 * Puts a ButtonTabControl for a DrawButtonObject into an ObjectPropertiesDialog with no session
 * and checks that the tab shows the object's data, writes a chosen mode straight back to it and
 * enables only that mode's definition button.
 */
using System;
using System.Windows.Forms;
using NUnit.Framework;
using Torvodex.onVision.ObjectModel.DrawObjects;
using Torvodex.onVision.SpreadSheetDialogs;
using Torvodex.onVision.SpreadsheetDialogs;
using Torvodex.Reporting.Base;

namespace Torvodex.onVision.SpreadsheetDialogs.Tests
{
    /// <summary>The button tab of the drawing-object properties dialog, shown in its dialog (under Xvfb).</summary>
    [TestFixture]
    public class ButtonTabTests
    {
        /// <summary>
        /// Searches all nested controls by name and takes the first match; a missing name throws
        /// IndexOutOfRangeException.
        /// </summary>
        private static T Find<T>(Control root, string name) where T : Control
        {
            return (T)root.Controls.Find(name, true)[0];
        }

        [Test]
        public void ChoosingAModeStoresItAndEnablesOnlyItsDefinitionButton()
        {
            DrawButtonObject button = new DrawButtonObject();
            button.Data.ButtonMode = ButtonMode.Jump;
            button.Data.Caption = "Go";
            using (ObjectPropertiesDialog dialog = new ObjectPropertiesDialog(null, new EngineContextID(new EngineID(1), new PageID(0))))
            {
                ButtonTabControl tab = new ButtonTabControl(button, dialog);
                dialog.AddTab("Button", tab);
                // The dialog is shown and messages pumped so the tab's controls exist on screen
                // before they are read.
                dialog.Show();
                System.Windows.Forms.Application.DoEvents();

                Assert.That(Find<TextBox>(tab, "textBoxCaption").Text, Is.EqualTo("Go"));
                Assert.That(Find<Button>(tab, "buttonJumpDef").Enabled, Is.True);
                Assert.That(Find<Button>(tab, "buttonPickListMan").Enabled, Is.False);

                // Checking the radio button is expected to set ButtonMode at once, without OK, and
                // swap which definition button is enabled.
                Find<RadioButton>(tab, "radioButtonPickList").Checked = true;
                System.Windows.Forms.Application.DoEvents();

                Assert.That(button.Data.ButtonMode, Is.EqualTo(ButtonMode.PickList));
                Assert.That(Find<Button>(tab, "buttonPickListMan").Enabled, Is.True);
                Assert.That(Find<Button>(tab, "buttonJumpDef").Enabled, Is.False);
                dialog.Close();
            }
        }

        [Test]
        public void PickListModeCanBeWithheldByTheDrawObject()
        {
            DrawButtonObject button = new DrawButtonObject();
            // With the pick list withheld its radio button is expected to be disabled, and a
            // button with default data to start in no-action mode; both are checked without
            // showing the dialog.
            button.EnablePickListButton = false;
            using (ObjectPropertiesDialog dialog = new ObjectPropertiesDialog(null, new EngineContextID(new EngineID(1), new PageID(0))))
            {
                ButtonTabControl tab = new ButtonTabControl(button, dialog);
                dialog.AddTab("Button", tab);
                Assert.That(Find<RadioButton>(tab, "radioButtonPickList").Enabled, Is.False);
                Assert.That(Find<RadioButton>(tab, "radioButtonNoAction").Checked, Is.True);
            }
        }
    }
}
