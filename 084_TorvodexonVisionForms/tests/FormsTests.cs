/*
 * Drives the object history dialog, the string table picker and the linear cut geometry directly.
 * The dialog tests show the form and pump the message queue with DoEvents so that layout and
 * events run. They then act on controls found by walking the control tree. Finally they check the
 * fake application's recorded errors and each version's RolledBack flag.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using System.Windows.Forms;
using NUnit.Framework;
using Torvodex.onVision.Forms.Chart.Interiors.Cutting;
using Torvodex.onVision.Forms.Chart.Interiors.Cutting.CuttingPoints;
using Torvodex.onVision.Forms.Reporting;
using Torvodex.onVision.Forms.Resources;
using Torvodex.Reporting.ObjectModel.onVision;

namespace Torvodex.onVision.Forms.Tests
{
    [TestFixture]
    public class FormsTests
    {
        /// <summary>
        /// Walks the tree depth-first, yielding each control before its children, so buttons nested
        /// inside panels are found too.
        /// </summary>
        private static IEnumerable<Control> AllControls(Control parent)
        {
            foreach (Control child in parent.Controls)
            {
                yield return child;
                foreach (Control grandChild in AllControls(child))
                    yield return grandChild;
            }
        }

        [Test]
        public void ObjectHistoryGetRollsBackTheSelectedVersionAndCloses()
        {
            Application application = new Application();
            History first = new History(1, "anna", new DateTime(2026, 1, 2, 10, 0, 0), "created", HistoryActionType.Create);
            History second = new History(2, "ben", new DateTime(2026, 2, 3, 11, 30, 0), "checked in", HistoryActionType.CheckIn);
            // Two versions are given; the form preselects the first, and the rollback assertions
            // rely on that.
            Report report = new Report("Sales", new Histories(first, second));

            using (ObjectHistoryForm form = new ObjectHistoryForm(application))
            {
                form.Initialize(report);
                form.Show();
                System.Windows.Forms.Application.DoEvents();

                Assert.AreEqual("History of Sales", form.Text);
                // Single fails the test if no button, or more than one, has that name.
                Button get = AllControls(form).OfType<Button>().Single(b => b.Name == "buttonGet");
                Button recursive = AllControls(form).OfType<Button>().Single(b => b.Name == "buttonGetRecursive");
                Assert.IsTrue(get.Enabled);
                Assert.IsFalse(recursive.Enabled, "recursive rollback is for folders only");

                // PerformClick runs the handler synchronously, and DoEvents then lets the close
                // take effect.
                get.PerformClick();
                System.Windows.Forms.Application.DoEvents();

                Assert.IsTrue(first.RolledBack, "the preselected first version is restored");
                Assert.IsFalse(second.RolledBack);
                Assert.IsFalse(form.Visible, "the dialog closes after the rollback");
                CollectionAssert.IsEmpty(application.Errors);
            }
        }

        [Test]
        public void StringTablePickerRefusesOkWithoutASelectedString()
        {
            Application application = new Application();
            // Select mode over a connection that has no strings, so no string can be selected.
            using (StringTableForm form = new StringTableForm(new Connection(application), StringTableMode.SelectString))
            {
                form.Show();
                System.Windows.Forms.Application.DoEvents();

                // Setting DialogResult and then calling Close acts like pressing OK. The form
                // refuses to close and reports an error.
                form.DialogResult = DialogResult.OK;
                form.Close();
                System.Windows.Forms.Application.DoEvents();
                Assert.IsTrue(form.Visible, "OK without a selected string keeps the picker open");
                // Comparing the whole array also checks that the error was raised exactly once.
                Assert.AreEqual(new[] { Strings.Error_StringTable_TextSelection }, application.Errors.ToArray());

                form.DialogResult = DialogResult.Cancel;
                form.Close();
                System.Windows.Forms.Application.DoEvents();
                Assert.IsFalse(form.Visible, "Cancel closes it");
            }
        }

        /// <summary>
        /// The timeout fails the test after 20 seconds if the path computation does not return.
        /// </summary>
        [Test, Timeout(20000)]
        public void ACutFromACornerKeepsTheTriangleBeforeIt()
        {
            // On the 100×100 rectangle the relative points (0,1) and (1,0) become (0,100) and
            // (100,0), a diagonal between the lower-left and upper-right corners in screen
            // coordinates.
            LinearCut cut = new LinearCut { FirstCuttingPoint = new CuttingPointRelative(0, 1), SecondCuttingPoint = new CuttingPointRelative(1, 0) };
            GraphicsPath shape = new GraphicsPath();
            shape.AddRectangle(new RectangleF(0, 0, 100, 100));
            // The expected path starts and ends at (0,0), so its four points trace the triangle on
            // the origin's side of the cut.
            CollectionAssert.AreEqual(new[] { new PointF(0, 0), new PointF(0, 100), new PointF(100, 0), new PointF(0, 0) },
                cut.GetCuttingPath(shape).PathPoints);
        }
    }
}
