/*
 * Checks ScheduledTaskDefinition's defaults, validation messages, dirty tracking and a round trip
 * through the data contract serializer, all against an in-memory context with one printer and two
 * time zones. Errors are read per property through GetErrors, on the task and on its export and
 * notification parts, and compared with the editor's resource strings.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using NUnit.Framework;
using Torvodex.onVision.ScheduledTasks.Resources;
using Torvodex.onVision.ScheduledTasks.ScheduledTasksService;

namespace Torvodex.onVision.ScheduledTasks.Tests
{
    [TestFixture]
    public class ScheduledTaskDefinitionTests
    {
        private static ScheduledTasksContext NewContext()
        {
            // The owner of a new task is taken from CurrentUser, and its time zone from the first
            // entry of TimeZones, so the order of that list matters for the default checked below.
            return new ScheduledTasksContext
            {
                CurrentUser = "anna",
                Printers = new ObservableCollection<string> { "Printer A" },
                PrinterPaperSources = new Dictionary<string, ObservableCollection<PaperSource>>(),
                TimeZones = new ObservableCollection<string> { "No/Such_Zone", "Other/Zone" },
            };
        }

        private static List<object> Errors(IEnumerable errors)
        {
            // GetErrors gives null for a property without errors; turning that into an empty list
            // lets Is.Empty and Is.EqualTo compare either way.
            return errors == null ? new List<object>() : errors.Cast<object>().ToList();
        }

        [Test]
        public void OpeningAStoredTaskGivesAnUnchangedDefinitionWithItsBook()
        {
            var stored = new ScheduledTaskDefinition(NewContext());
            stored.LocalizedName = "Weekly book";
            stored.Book = new ReportBook { ID = Guid.NewGuid(), LocalizedName = "Sales book", CanUseForBursting = true };
            // A global book marks the task as a report-book task, which the read copy is expected
            // to report through IsReportBook.
            stored.BookType = ScheduledTaskBookType.GlobalBook;
            stored.Export.Subject = "Sales";
            stored.Notification.TypeProxy = NotificationType.Email;
            stored.Notification.EmailTotalAddressList = new EMailList { new EMail { Address = "controlling@example.org" } };

            // The definition as the service's answer brings it: through the contract's serializer.
            var serializer = new DataContractSerializer(typeof(ScheduledTaskDefinition));
            using (var stream = new MemoryStream())
            {
                serializer.WriteObject(stream, stored);
                // Rewinding is needed; otherwise ReadObject would start at the end of the written
                // data.
                stream.Position = 0;
                var task = (ScheduledTaskDefinition)serializer.ReadObject(stream);
                Assert.That(task.LocalizedName, Is.EqualTo("Weekly book"));
                Assert.That(task.Owner, Is.EqualTo("anna"));
                Assert.That(task.IsReportBook, Is.True);
                // ReportBook and Book are expected to be the same instance after reading.
                Assert.That(task.ReportBook, Is.SameAs(task.Book));
                Assert.That(task.IsDynamicAvailable, Is.True);
                Assert.That(task.Export.Subject, Is.EqualTo("Sales"));
                Assert.That(task.Notification.EmailTotalAddressList[0].Address, Is.EqualTo("controlling@example.org"));
                // A freshly read definition counts as unchanged, and it passes validation with its
                // book and address.
                Assert.That(task.IsDirty, Is.False);
                Assert.That(task.Validate(), Is.True);

                // E-mail notification needs an address.
                task.Notification.EmailTotalAddressList.Clear();
                // Clearing the address list alone marks the task dirty and breaks the e-mail
                // notification rule.
                Assert.That(task.IsDirty, Is.True);
                Assert.That(task.Validate(), Is.False);
                Assert.That(Errors(task.Notification.GetErrors("TypeProxy")), Is.EqualTo(new[] { ScheduledTasksEditorStrings.VALIDATION_NOTIFICATION_EMAIL_ATTACHMENTS }));
                // Reset so the next steps start from an unchanged task.
                task.ResetDirtyFlag();

                // Only the active output counts: a print change leaves an export task unchanged.
                task.Print.Printer = "Printer A";
                // A new task's output is export, so a print setting does not count as a change.
                Assert.That(task.IsDirty, Is.False);
                task.Export.SubjectProxy = "Stock";
                Assert.That(task.IsDirty, Is.True);
                task.ResetDirtyFlag();
                Assert.That(task.IsDirty, Is.False);
                task.Book.LocalizedName = "Renamed";
                Assert.That(task.IsDirty, Is.True);
                // A changed book shows as a local book.
                Assert.That(task.Book.LocalizedName, Is.EqualTo(ScheduledTasksEditorStrings.LOCAL_BOOK));
            }
        }

        [Test]
        public void ANewSingleReportTaskNeedsANameAndAReport()
        {
            var task = new ScheduledTaskDefinition(NewContext());
            // Owner and time zone come from the context; the first zone is used even though it is
            // not a real zone name.
            Assert.That(task.Owner, Is.EqualTo("anna"));
            Assert.That(task.TimeZone, Is.EqualTo("No/Such_Zone"));
            Assert.That(task.Type, Is.EqualTo(ScheduleType.Export));
            Assert.That(task.IsSingleReport, Is.True);

            // Validate reports each failure under its property name, here both the name and the
            // missing report.
            Assert.That(task.Validate(), Is.False);
            Assert.That(Errors(task.GetErrors("Name")), Is.EqualTo(new[] { ScheduledTasksEditorStrings.VALIDATION_REQUIRED_NAME }));
            Assert.That(Errors(task.GetErrors("SingleReport")), Is.EqualTo(new[] { ScheduledTasksEditorStrings.VALIDATION_REPORT_MISSING }));

            task.LocalizedName = "Daily sales";
            task.SingleReport = new LodReportTreeNode { ID = Guid.NewGuid().ToString(), Text = "Sales" };
            // The file name follows the report node's text.
            Assert.That(task.SingleReportFilename, Is.EqualTo("Sales"));
            Assert.That(task.Validate(), Is.True);
            Assert.That(task.HasErrors, Is.False);

            // A task without an output type is refused; a report book task needs its book.
            task.TypeProxy = ScheduleType.Unknown;
            // Setting the type through its proxy checks it at once, without Validate.
            Assert.That(Errors(task.GetErrors("TypeProxy")), Is.EqualTo(new[] { ScheduledTasksEditorStrings.VALIDATION_SCHEDULETYPE_WRONG }));
            task.TypeProxy = ScheduleType.Export;
            task.IsReportBook = true;
            Assert.That(task.Validate(), Is.False);
            Assert.That(Errors(task.GetErrors("ReportBook")), Is.EqualTo(new[] { ScheduledTasksEditorStrings.VALIDATION_REPORT_BOOK_MISSING }));
            // Once the task is a report book, its single-report file name can no longer be set.
            Assert.Throws<NotSupportedException>(() => task.SingleReportFilename = "x");
        }

        [Test]
        public void AnExportSentByEMailNeedsARecipientSubjectAndMessage()
        {
            var task = new ScheduledTaskDefinition(NewContext());
            task.LocalizedName = "Daily sales";
            task.SingleReport = new LodReportTreeNode { ID = Guid.NewGuid().ToString(), Text = "Sales" };
            // Sending by e-mail makes a recipient, a subject and a message required.
            task.Export.SendEmail = true;

            Assert.That(task.Validate(), Is.False);
            Assert.That(Errors(task.Export.GetErrors("EmailToProxy")), Is.EqualTo(new[] { ScheduledTasksEditorStrings.VALIDATION_REQUIRED_EMAILRECIPIENT }));
            Assert.That(Errors(task.Export.GetErrors("SubjectProxy")), Is.EqualTo(new[] { ScheduledTasksEditorStrings.VALIDATION_REQUIRED_SUBJECT }));
            Assert.That(Errors(task.Export.GetErrors("MessageProxy")), Is.EqualTo(new[] { ScheduledTasksEditorStrings.VALIDATION_REQUIRED_MESSAGE }));
            // The parts' errors are listed with the task's own.
            Assert.That(Errors(task.GetErrors(null)), Has.Member(ScheduledTasksEditorStrings.VALIDATION_REQUIRED_SUBJECT));
            Assert.That(task.HasErrors, Is.True);

            // One recipient in any of To, Cc, Bcc satisfies all three fields.
            task.Export.EmailCcProxy = "controlling@example.org";
            // The Cc proxy passes the address on and clears the recipient errors of To and Bcc as
            // well.
            Assert.That(task.Export.EmailCc, Is.EqualTo("controlling@example.org"));
            Assert.That(task.Export.GetErrors("EmailToProxy"), Is.Null);
            Assert.That(task.Export.GetErrors("EmailBccProxy"), Is.Null);

            // An empty subject is refused and not taken over.
            task.Export.SubjectProxy = "";
            // The refused empty subject is not stored, so Subject stays at its earlier null.
            Assert.That(task.Export.Subject, Is.Null);
            task.Export.SubjectProxy = "Sales";
            task.Export.MessageProxy = "Attached.";
            Assert.That(task.Validate(), Is.True);
            // With every rule met, asking for all errors with a null name yields none.
            Assert.That(Errors(task.GetErrors(null)), Is.Empty);

            // A file export needs its destination unless it is taken from the book (dynamic).
            task.Export.DeliveryTarget = FileDeliveryTarget.FileSystem;
            Assert.That(task.Validate(), Is.False);
            Assert.That(Errors(task.Export.GetErrors("DestinationProxy")), Is.EqualTo(new[] { ScheduledTasksEditorStrings.VALIDATION_REQUIRED_DESTINATION }));
            // A dynamic destination drops the requirement for a fixed one.
            task.Export.IsDynamicDestination = true;
            Assert.That(task.Validate(), Is.True);
        }
    }
}
