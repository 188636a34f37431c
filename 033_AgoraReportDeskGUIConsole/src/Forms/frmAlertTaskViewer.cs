/*
 * Shows the alert tasks of the console's selected document and node, and for the chosen task
 * fetches its details and scheduled events from the alert server named in the options. The
 * constructor calls DisplayTasks, which fills lvTasks with descriptions, keeps each task id in the
 * row's Tag and selects the first row; that selection raises lvTasks_SelectedIndexChanged, which
 * loads the right-hand details list and the events list. Selecting an event writes a text log
 * built from the AlertTaskEventItem kept in that row's Tag. The two buttons either remove the task
 * on the server or schedule it to run shortly, then refresh the lists.
 */
#region Using directives

using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using System.Threading;

using Agora.Portal.Tokenizer;
using Agora.Common;
using Agora.CommonUI;
using Agora.Common.Alert;
using Agora.Common.Alert.Tasks;
using Agora.ReportDesk.Documents;
using Agora.ReportDesk.Documents.Alert;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Common;
using Agora.Gateway;
using Agora.Engine;

#endregion

namespace Agora.ReportDesk.GUI.Console.Forms
{
    public partial class frmAlertTaskViewer : Form
    {
        #region Class Variables

        /// <summary>
        /// Supplies the selected document, node and user for the task query, the translation lookup
        /// (oAgora.Culture.TransMes) for every label, and ScheduleAlertTask for the Schedule Now
        /// button.
        /// </summary>
        ReportDeskConsole _console;
        /// <summary>
        /// Server and Port from these options go into every request this form sends, and the whole
        /// object is passed to the task list query.
        /// </summary>
        Agora.ReportDesk.Documents.Alert.AlertIntergrationOptions _options;

        #endregion

        #region Constructor

        /// <summary>
        /// Fields are set before DisplayTasks runs because it reads both of them.
        /// InitializeComponent must come first, since it creates the list views and hooks up the
        /// SelectedIndexChanged handlers that the first-row selection relies on.
        /// </summary>
        public frmAlertTaskViewer(ReportDeskConsole console, Agora.ReportDesk.Documents.Alert.AlertIntergrationOptions options)
        {
            InitializeComponent();

            _console = console;
            _options = options;

            DisplayTasks();            
        }

        #endregion

        #region Display Methods

        private void DisplayTasks()
        {
            try
            {
                // All four panes are cleared so that details, events or log text from an earlier
                // load do not remain beside a new task list.
                lvTasks.Items.Clear();
                lvDetails.Items.Clear();
                lvEvents.Items.Clear();
                txtLog.Text = "";

                List<Agora.ReportDesk.Documents.Alert.AlertTaskItem> list = _console.SelectedDocument.GetAlertIntergrationTaskList(_console.SelectedNode, _console.User, _options);
                ListViewItem listitem = null;

                for (int i = 0; i < list.Count; i++)
                {
                    listitem = new ListViewItem(list[i].Description);
                    // The Tag holds the task id as a boxed int. The selection handler and both
                    // buttons unbox it with an (int) cast, so anything else stored here would
                    // throw there.
                    listitem.Tag = list[i].TaskID;
                    lvTasks.Items.Add(listitem);
                }

                // Selecting row 0 raises SelectedIndexChanged, which loads that task's details and
                // events. An empty list leaves the right-hand panes blank.
                if (lvTasks.Items.Count > 0)
                {
                    lvTasks.Items[0].Selected = true;
                }
            }
            catch(Exception ex)
            {
                // Any failure, including one from the task list query, is shown to the user, and
                // the panes cleared above stay empty.
                MessageBox.Show(this, ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
        }

        private void cmdClose_Click(object sender, EventArgs e)
        {
            this.Close();
            this.Dispose();
        }
        
        #endregion

        #region Selected Task Display

        private void lvTasks_SelectedIndexChanged(object sender, EventArgs e)
        {
            // When the user moves from one row to another, ListView raises SelectedIndexChanged
            // once with nothing selected and again with the new row. This guard ignores the empty
            // step.
            if (lvTasks.SelectedItems.Count != 1)
            {
                return;
            }

            // Details and events are separate server requests, and each method has its own
            // try/catch, so a failure in the first still lets the second run.
            DisplayTaskDetails((int)lvTasks.SelectedItems[0].Tag);
            DisplayTaskEvents((int)lvTasks.SelectedItems[0].Tag);
        }

        /// <summary>
        /// Asks the server for the task's schedule entries and lists one row per event. The request
        /// body is a token buffer holding TaskID, Index 0 and Max 100.
        /// </summary>
        private void DisplayTaskEvents(int taskID)
        {
            try
            {
                lvEvents.Items.Clear();
                txtLog.Text = "";

                AlertRequest request = new AlertRequest(RequestTypes.Schedule);
                request.ComputerName = _options.Server;
                request.Port = _options.Port;

                // Add2 takes all three arguments by ref, so the key and value are reassigned to
                // these locals before each call.
                string Buffer = "";
                string Tokenkey = null;
                object obj = null;
                csScript script = new csScript();

                Tokenkey = "TaskID";
                obj = taskID;
                script.Add2(ref Buffer, ref Tokenkey, ref obj);

                Tokenkey = "Index";
                obj = 0;
                script.Add2(ref Buffer, ref Tokenkey, ref obj);

                Tokenkey = "Max";
                obj = 100;
                script.Add2(ref Buffer, ref Tokenkey, ref obj);

                request.Add("Request Schedule List", Buffer);
                Buffer = Agora.Common.Alert.Common.SendRequest(request);

                // An "ERROR" reply leaves the events list empty without any message, whereas an
                // exception does produce one.
                if (Buffer == "ERROR")
                {
                    return;
                }

                ListViewItem listitem = null;
                // The key "UID:5=" is rewritten to "UID=" before parsing, so the parser reports
                // the code as "UID", which the switch below matches.
                Buffer = Buffer.Replace("UID:5=", "UID=");

                AlertTaskEventItem eventitem = null;
                bool WarningBit = false;

                // The reply is parsed as a sequence of code/value pairs. Each event is expected as
                // T, then S and M, then UID. T starts a new event and row, S and M fill in the
                // current event, and UID completes it and adds the row. A row therefore appears
                // only once its UID arrives.
                script.Start(ref Buffer, ref WarningBit);
                while (!script.EOF())
                {
                    switch (script.Code)
                    {
                        case "T":
                            listitem = new ListViewItem();
                            eventitem = new AlertTaskEventItem();
                            eventitem.Time = (DateTime)script.Value;
                            listitem.Tag = eventitem;
                            // The first column is the short date followed by the 24-hour time. For
                            // example, 2:05 in the afternoon is shown as 14:05 after the date, and
                            // Day and Month columns follow.
                            listitem.Text = eventitem.Time.ToShortDateString() + " " + eventitem.Time.ToString("HH:mm");
                            listitem.SubItems.Add(GetDateDay(eventitem.Time));
                            listitem.SubItems.Add(GetDateMonth(eventitem.Time));
                            break;
                        case "S":
                            // The value is unboxed as short before the enum cast. A boxed value of
                            // any other numeric type throws InvalidCastException, which the catch
                            // below turns into a message.
                            eventitem.Status = (EventStatus)((short)script.Value);
                            break;
                        case "M":
                            eventitem.Message = (string)script.Value;
                            break;
                        case "UID":
                            eventitem.UID = script.Value.ToString();
                            lvEvents.Items.Add(listitem);
                            break;
                    }
                    script.MoveNext();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
        }

        /// <summary>
        /// Turns the weekday into a translated name using "@"-prefixed keys, for the Day column.
        /// </summary>
        private string GetDateDay(DateTime time)
        {
            switch (time.DayOfWeek)
            {
                case DayOfWeek.Monday:
                    return (_console.oAgora.Culture.TransMes("@MONDAY"));
                case DayOfWeek.Tuesday:
                    return (_console.oAgora.Culture.TransMes("@TUESDAY"));
                case DayOfWeek.Wednesday:
                    return (_console.oAgora.Culture.TransMes("@WEDNESDAY"));
                case DayOfWeek.Thursday:
                    return (_console.oAgora.Culture.TransMes("@THURSDAY"));
                case DayOfWeek.Friday:
                    return (_console.oAgora.Culture.TransMes("@FRIDAY"));   
                case DayOfWeek.Saturday:
                    return (_console.oAgora.Culture.TransMes("@SATURDAY"));
                case DayOfWeek.Sunday:
                    return (_console.oAgora.Culture.TransMes("@SUNDAY"));
     
                default:
                    return ("Some sort of new day");
            }
        }

        /// <summary>
        /// Maps Month 1 to 12 to translated month names for the Month column.
        /// </summary>
        private string GetDateMonth(DateTime time)
        {
            switch (time.Month)
            {
                case 1:
                    return (_console.oAgora.Culture.TransMes("@JANUARY"));
                case 2:
                    return (_console.oAgora.Culture.TransMes("@FEBRUARY"));
                case 3:
                    return (_console.oAgora.Culture.TransMes("@MARCH"));
                case 4:
                    return (_console.oAgora.Culture.TransMes("@APRIL"));
                case 5:
                    return (_console.oAgora.Culture.TransMes("@MAY"));
                case 6:
                    return (_console.oAgora.Culture.TransMes("@JUNE"));
                case 7:
                    return (_console.oAgora.Culture.TransMes("@JULY"));
                case 8:
                    return (_console.oAgora.Culture.TransMes("@AUGUST"));
                case 9:
                    return (_console.oAgora.Culture.TransMes("@SEPTEMBER"));
                case 10:
                    return (_console.oAgora.Culture.TransMes("@OCTOBER"));
                case 11:
                    return (_console.oAgora.Culture.TransMes("@NOVEMBER"));
                case 12:
                    return (_console.oAgora.Culture.TransMes("@DECEMBER"));

                default:
                    return ("Some sort of new month");
            }
        }

        /// <summary>
        /// Gives the translated status label used in the event log text shown in txtLog.
        /// </summary>
        private string GetStatusValue(EventStatus status)
        {
            switch (status)
            {
                case EventStatus.Pending:
                    return (_console.oAgora.Culture.TransMes("@PENDING"));
                case EventStatus.TimedOut:
                    return (_console.oAgora.Culture.TransMes("@TIMED_OUT"));
                case EventStatus.Waiting:
                    return (_console.oAgora.Culture.TransMes("@WAITING_FOR_EX"));
                case EventStatus.OK:
                    return (_console.oAgora.Culture.TransMes("@FINISHED"));
                case EventStatus.Executing:
                    return (_console.oAgora.Culture.TransMes("@EXECUTING"));
                // Failed and DependencyFailed share one label. Status values not listed here fall through
                // to the fixed text below.
                case EventStatus.Failed:
                case EventStatus.DependencyFailed:
                    return (_console.oAgora.Culture.TransMes("@FAILED"));
            }

            return ("Unknown Status");
        }

        /// <summary>
        /// Sends "Request Task Details" with the id as text and parses the reply with FromBuffer.
        /// It then adds six fixed property rows, followed by a block for each process.
        /// </summary>
        private void DisplayTaskDetails(int taskID)
        {
            try
            {
                lvDetails.Items.Clear();

                AlertRequest request = new AlertRequest(RequestTypes.Schedule);
                request.ComputerName = _options.Server;
                request.Port = _options.Port;

                request.Add("Request Task Details", "" + taskID);
                
                string Buffer = Agora.Common.Alert.Common.SendRequest(request);

                if (Buffer == "ERROR")
                {
                    return;
                }

                Alert_Task task = Agora.Common.Alert.Common.FromBuffer(Buffer);

                // If the reply cannot be turned into a task, the details list is left empty.
                if (task == null)
                {
                    return;
                }

                ListViewItem listitem = new ListViewItem();
                listitem.Text = _console.oAgora.Culture.TransMes("@TASK_ID");
                listitem.SubItems.Add("" + task.TaskID);
                lvDetails.Items.Add(listitem);

                listitem = new ListViewItem();
                listitem.Text = _console.oAgora.Culture.TransMes("@DESCRIPTION");
                listitem.SubItems.Add(task.Description);
                lvDetails.Items.Add(listitem);

                listitem = new ListViewItem();
                listitem.Text = _console.oAgora.Culture.TransMes("@USERID");
                listitem.SubItems.Add(task.UserID);
                lvDetails.Items.Add(listitem);

                listitem = new ListViewItem();
                listitem.Text = _console.oAgora.Culture.TransMes("@NOTES");
                listitem.SubItems.Add(task.Notes);
                lvDetails.Items.Add(listitem);

                listitem = new ListViewItem();
                listitem.Text = _console.oAgora.Culture.TransMes("@MODIFIEDBY");
                listitem.SubItems.Add(task.ModifiedBy);
                lvDetails.Items.Add(listitem);

                listitem = new ListViewItem();
                listitem.Text = _console.oAgora.Culture.TransMes("@MODIFIEDDATE");
                listitem.SubItems.Add(task.ModifiedDate.ToShortDateString());
                lvDetails.Items.Add(listitem);

                // The loop counts from 0, but processes are fetched 1-based with GetProcess(i +
                // 1). With Count 2 it reads processes 1 and 2, and the blue headings show 1 and 2.
                // Each block starts with an empty spacer row.
                for (int i = 0; i < task.Processes.Count; i++)
                {
                    listitem = new ListViewItem();
                    listitem.Text = "";
                    listitem.SubItems.Add("");
                    lvDetails.Items.Add(listitem);

                    listitem = new ListViewItem();
                    listitem.Text = _console.oAgora.Culture.TransMes("@PROCESS_NUM", "" + (i + 1));
                    listitem.ForeColor = System.Drawing.Color.Blue;
                    // The process name is translated word by word (see GetProcessName) rather than
                    // as a whole string.
                    listitem.SubItems.Add(GetProcessName(task.Processes.GetProcess(i + 1).Name));
                    lvDetails.Items.Add(listitem);

                    AppendProcessDetails(task.Processes.GetProcess(i + 1));
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
        }

        #region Process Details

        /// <summary>
        /// Dispatches on ProcType to the overload for that process type. The cast must agree with
        /// the flag, or InvalidCastException reaches the catch in DisplayTaskDetails. Types not
        /// listed add no rows.
        /// </summary>
        private void AppendProcessDetails(Alert_Task_Process proc)
        {
            switch (proc.ProcType)
            {
                case Alert_Task_Process.ProcessTypes.Is_Excel:
                    AppendProcessDetails((Alert_Task_Excel)proc);
                    break;
                case Alert_Task_Process.ProcessTypes.Is_Word:
                    AppendProcessDetails((Alert_Task_Word)proc);
                    break;
                case Alert_Task_Process.ProcessTypes.Is_Executive:
                    AppendProcessDetails((Alert_Task_Executive)proc);
                    break;
                case Alert_Task_Process.ProcessTypes.Is_NetEnterpriseSave:
                    AppendProcessDetails((Alert_Task_NetEnterprise_Save)proc);
                    break;
                case Alert_Task_Process.ProcessTypes.Is_NetEnterprisePublish:
                    AppendProcessDetails((Alert_Task_NetEnterprise_Publish)proc);
                    break;
                case Alert_Task_Process.ProcessTypes.Is_NetEnterpriseUpdate:
                    AppendProcessDetails((Alert_Task_NetEnterprise_Update)proc);
                    break;
            }
        }

        private void AppendProcessDetails(Alert_Task_NetEnterprise_Update proc)
        {
        }

        private void AppendProcessDetails(Alert_Task_NetEnterprise_Save proc)
        {
        }

        private void AppendProcessDetails(Alert_Task_NetEnterprise_Publish proc)
        {
        }

        /// <summary>
        /// Lists the Word document, each save-as name (SaveFilenames is read 1-based), the printer,
        /// the PDF file and the e-mail recipients. Each group appears only when its enabled flag is
        /// set.
        /// </summary>
        private void AppendProcessDetails(Alert_Task_Word proc)
        {
            AddDetail("@WORD_DOC", proc.Filename);

            if (proc.SaveEnabled)
            {
                for (int i = 0; i < proc.SaveCount; i++)
                {
                    AddDetail("@SAVE_AS", proc.SaveFilenames[i + 1].Filename);
                }          
            }

            if (proc.PrintEnabled)
            {
                AddDetail("@PRINTER", proc.PrintName);
            }

            if (proc.PDFEnabled)
            {
                AddDetail("PDF", proc.PDFFilename);
            }

            if (proc.EmailEnabled)
            {
                // Addresses_Find positions the address cursor on the To entries, and the loop
                // walks it until EOF. Each row shows the display name, or the SMTP address when
                // the name is empty. The same walk is then repeated for CC.
                proc.Email.Addresses_Find(Alert_EMail.EMAIL_SEND_AS.AS_TO);
                while (!proc.Email.Addresses_EOF())
                {
                    if (proc.Email.Addresses_DisplayName != "")
                    {
                        AddDetail("@BGT_EMAIL", proc.Email.Addresses_DisplayName);
                    }
                    else
                    {
                        AddDetail("@BGT_EMAIL", proc.Email.Addresses_SMTPAddress);
                    }
                    proc.Email.Addresses_MoveNext();
                }

                proc.Email.Addresses_Find(Alert_EMail.EMAIL_SEND_AS.AS_CC);
                while (!proc.Email.Addresses_EOF())
                {
                    if (proc.Email.Addresses_DisplayName != "")
                    {
                        AddDetail("@EMAIL_CC", proc.Email.Addresses_DisplayName);
                    }
                    else
                    {
                        AddDetail("@EMAIL_CC", proc.Email.Addresses_SMTPAddress);
                    }
                    proc.Email.Addresses_MoveNext();
                }
            }
        }

        /// <summary>
        /// Lists the workbook and the extract path, but the path only when ExtractMode is 1. It
        /// then lists the enabled outputs: save names (1-based), printer, PDF, HTML, office file
        /// and e-mail To/CC recipients.
        /// </summary>
        private void AppendProcessDetails(Alert_Task_Executive proc)
        {
            AddDetail("@VIS_BOOK", proc.Filename);

            if (proc.ExtractMode == 1)
            {
                AddDetail("@EXTRACT_DRILLP", proc.ExtractPath);
            }

            if (proc.SaveEnabled)
            {
                for (int i = 0; i < proc.SaveCount; i++)
                {
                    AddDetail("@SAVE_AS", proc.SaveFilenames[i + 1]);
                }
            }

            if (proc.PrintEnabled)
            {
                AddDetail("@PRINTER", proc.PrintName);
            }

            if (proc.PDFEnabled)
            {
                AddDetail("PDF", proc.PDFFilename);
            }

            if (proc.HTMLEnabled)
            {
                AddDetail("@HTML", proc.HTMLFilename);
            }

            if (proc.OfficeEnabled)
            {
                AddDetail("@OFFICE", proc.OfficeFilename);
            }   

            if (proc.EmailEnabled)
            {
                proc.Email.Addresses_Find(Alert_EMail.EMAIL_SEND_AS.AS_TO);
                while (!proc.Email.Addresses_EOF())
                {
                    if (proc.Email.Addresses_DisplayName != "")
                    {
                        AddDetail("@BGT_EMAIL", proc.Email.Addresses_DisplayName);
                    }
                    else
                    {
                        AddDetail("@BGT_EMAIL", proc.Email.Addresses_SMTPAddress);
                    }
                    proc.Email.Addresses_MoveNext();
                }

                proc.Email.Addresses_Find(Alert_EMail.EMAIL_SEND_AS.AS_CC);
                while (!proc.Email.Addresses_EOF())
                {
                    if (proc.Email.Addresses_DisplayName != "")
                    {
                        AddDetail("@EMAIL_CC", proc.Email.Addresses_DisplayName);
                    }
                    else
                    {
                        AddDetail("@EMAIL_CC", proc.Email.Addresses_SMTPAddress);
                    }
                    proc.Email.Addresses_MoveNext();
                }
            }
        }

        /// <summary>
        /// The Excel process uses its own Function* flags. Named-range override and scenarios only
        /// report a translated "enabled" value, while macros and save names are listed one per row.
        /// </summary>
        private void AppendProcessDetails(Alert_Task_Excel proc)
        {
            AddDetail("@BGT_WKBOOK", proc.Filename);

            if (proc.OverrideNamedRanges.FunctionNamedRanges)
            {
                AddDetail("@OVERRIDE_NAMED", _console.oAgora.Culture.TransMes("@ENABLED"));
            }

            if (proc.OverrideScenarios.FunctionScenarios)
            {
                AddDetail("@SET_SCENARIOS", _console.oAgora.Culture.TransMes("@ENABLED"));
            }         

            if (proc.Macros.FunctionMacro)
            {
                for (int i = 0; i < proc.Macros.Count; i++)
                {
                    // Macro names and save file names are both fetched with 1-based indexes, so
                    // the loop passes i + 1.
                    AddDetail("@MACRONAME", proc.Macros.Macro_GetName(i + 1));
                }
            }

            if (proc.Save.FunctionSave)
            {
                for (int i = 0; i < proc.Save.Count; i++)
                {
                    AddDetail("@SAVE_AS", proc.Save.Filename(i + 1));
                }
            }

            if (proc.FunctionPrint)
            {
                AddDetail("@PRINTER", proc.Print_Printer);
            }

            if (proc.FunctionEmail)
            {
                proc.Email.Addresses_Find(Alert_EMail.EMAIL_SEND_AS.AS_TO);
                while (!proc.Email.Addresses_EOF())
                {
                    if (proc.Email.Addresses_DisplayName != "")
                    {
                        AddDetail("@BGT_EMAIL", proc.Email.Addresses_DisplayName);
                    }
                    else
                    {
                        AddDetail("@BGT_EMAIL", proc.Email.Addresses_SMTPAddress);
                    }
                    proc.Email.Addresses_MoveNext();
                }

                proc.Email.Addresses_Find(Alert_EMail.EMAIL_SEND_AS.AS_CC);
                while (!proc.Email.Addresses_EOF())
                {
                    if (proc.Email.Addresses_DisplayName != "")
                    {
                        AddDetail("@EMAIL_CC", proc.Email.Addresses_DisplayName);
                    }
                    else
                    {
                        AddDetail("@EMAIL_CC", proc.Email.Addresses_SMTPAddress);
                    }
                    proc.Email.Addresses_MoveNext();
                }
            }
        }

        /// <summary>
        /// Adds one row to the details list. Only the code in the left column is translated; the
        /// value is shown exactly as given.
        /// </summary>
        private void AddDetail(string code, string value)
        {
            ListViewItem item = new ListViewItem();
            item.Text = _console.oAgora.Culture.TransMes(code);
            item.SubItems.Add(value);
            lvDetails.Items.Add(item);
        }

        /// <summary>
        /// Splits the name on spaces and translates each word with a trailing space added to the
        /// key, then joins the results and trims the end. For example, "A B" becomes TransMes("A ")
        /// + TransMes("B ") with the final trailing space removed.
        /// </summary>
        private string GetProcessName(string name)
        {
            string strResult = "";

            string[] strList = name.Split(' ');
            for (int x = 0; x < strList.Length; x++)
            {
                strResult += _console.oAgora.Culture.TransMes(strList[x] + " ");
            }

            return (strResult.TrimEnd());
        }
        #endregion

        #endregion

        #region Selected Event Display

        /// <summary>
        /// Clearing the log first means that a deselection, or any failure below, leaves the log
        /// empty. Exceptions here are silently ignored.
        /// </summary>
        private void lvEvents_SelectedIndexChanged(object sender, EventArgs e)
        {
            txtLog.Text = "";
            
            try
            {
                if (lvEvents.SelectedItems.Count != 1)
                {
                    return;
                }

                // The Tag was set to the AlertTaskEventItem when the row was built in
                // DisplayTaskEvents.
                AlertTaskEventItem eventitem = (AlertTaskEventItem) lvEvents.SelectedItems[0].Tag;

                StringBuilder sb = new StringBuilder();
                // The heading line ends with an extra CRLF, so AppendLine leaves a blank line
                // before the status line.
                sb.AppendLine(_console.oAgora.Culture.TransMes("@EVENT_LOG") + ": \r\n");
                sb.AppendLine(_console.oAgora.Culture.TransMes("@STATUS") + ": " + GetStatusValue(eventitem.Status));
                // The scheduled time is copied from the row's own text (date plus HH:mm) instead
                // of being formatted again from the event.
                sb.AppendLine(_console.oAgora.Culture.TransMes("@TIME_SCHEDULED") + ": " + lvEvents.SelectedItems[0].Text + "\r\n");
                sb.AppendLine(eventitem.Message);

                txtLog.Text = sb.ToString();
            }
            catch (Exception)
            {
            }            
        }
        #endregion

        #region Task Delete

        /// <summary>
        /// Both buttons act only on a single selected task and ask for confirmation first.
        /// Answering No cancels the action.
        /// </summary>
        private void cmdScheduleNow_Click(object sender, EventArgs e)
        {
            if (lvTasks.SelectedItems.Count != 1)
            {
                return;
            }

            if (MessageBox.Show(this, "Schedule Task '" + lvTasks.SelectedItems[0].Text + "' to run now?", ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
            {
                return;
            }

            // The task is scheduled through the console for one run ten seconds from now, passed
            // as a one-item list of times.
            _console.ScheduleAlertTask((int)lvTasks.SelectedItems[0].Tag, new List<DateTime> { (DateTime.Now.AddSeconds(10)) });

            // Only the events list is reloaded, so the newly scheduled entry can appear. The
            // details pane is not refreshed.
            DisplayTaskEvents((int)lvTasks.SelectedItems[0].Tag);
        }

        /// <summary>
        /// Sends a "Remove Task" request carrying the selected task's id as text.
        /// </summary>
        private void cmdDelete_Click(object sender, EventArgs e)
        {            
            if (lvTasks.SelectedItems.Count != 1)
            {
                return;
            }

            if (MessageBox.Show(this, "Delete Task '" + lvTasks.SelectedItems[0].Text + "'?", ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
            {
                return;
            }

            AlertRequest request = new AlertRequest(RequestTypes.Schedule);
            request.ComputerName = _options.Server;
            request.Port = _options.Port;

            request.Add("Remove Task", "" + (int)lvTasks.SelectedItems[0].Tag);

            string Buffer = Agora.Common.Alert.Common.SendRequest(request);

            // An "ERROR" reply is the only failure case handled here. An exception thrown by
            // SendRequest is not caught in this handler.
            if (Buffer == "ERROR")
            {
                MessageBox.Show(this, "Task Failed To Be Deleted", ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            // The task list is rebuilt before the success message appears, which also reselects
            // the first task and reloads its panes.
            DisplayTasks();
            MessageBox.Show(this, "Task Successfully Deleted", ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Information);
        }
        #endregion
    }
}
