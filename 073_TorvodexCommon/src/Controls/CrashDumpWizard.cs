// Missing from the tree: the crash-dump wizard of the common library (the TelteVo CrashDump
// control, 050, shows it): the user adds a description and a recipient, the dump is created and
// mailed through the SMTP server of the program's configuration (system.net/mailSettings). A dump
// that can't be sent stays in the folder: the dialog then ends with Abort and Path names the file.
using System;
using System.Net.Mail;
using System.Windows.Forms;
using Torvodex.Common.Tools;

namespace Torvodex.Common.Controls
{
	public class CrashDumpWizard : Form
	{
		private readonly string m_ProgramName;
		private readonly int m_IdProcess;
		private readonly DumpFileType m_DumpFileType;
		private readonly string m_Title;
		private readonly string m_Folder;
		private readonly TextBox txtDescription = new TextBox { Multiline = true, Dock = DockStyle.Fill, Name = "txtDescription" };
		private readonly TextBox txtRecipient = new TextBox { Dock = DockStyle.Top, Name = "txtRecipient" };
		private readonly Button btnSend = new Button { Text = "Send", Dock = DockStyle.Bottom, Name = "btnSend" };

		public CrashDumpWizard(string programName, int idProcess, DumpFileType dumpFileType, string title, string description, string path)
		{
			m_ProgramName = programName;
			m_IdProcess = idProcess;
			m_DumpFileType = dumpFileType;
			m_Title = title;
			m_Folder = path;
			Text = title;
			txtDescription.Text = description;
			Controls.Add(txtDescription);
			Controls.Add(txtRecipient);
			Controls.Add(btnSend);
			btnSend.Click += OnSend;
		}

		/// <summary>The dump file kept because it could not be sent.</summary>
		public string Path { get; private set; }

		private void OnSend(object sender, EventArgs e)
		{
			CrashDumpSetting setting = new CrashDumpSetting { ProgramName = m_ProgramName, Title = m_Title, Description = txtDescription.Text };
			if (!setting.CreateCrashDump(m_IdProcess, m_DumpFileType))
			{
				DialogResult = DialogResult.Cancel;
				return;
			}
			string zipFile = DumpHelper.CreateDumpZipfile(setting, m_Folder);
			try
			{
				using (MailMessage mail = new MailMessage())
				using (SmtpClient smtp = new SmtpClient())
				{
					mail.To.Add(txtRecipient.Text);
					mail.Subject = m_Title;
					mail.Body = txtDescription.Text;
					mail.Attachments.Add(new Attachment(zipFile));
					smtp.Send(mail);
				}
				System.IO.File.Delete(zipFile);
				DialogResult = DialogResult.OK;
			}
			catch (Exception ex) when (ex is SmtpException || ex is InvalidOperationException || ex is FormatException || ex is ArgumentException)
			{
				Path = zipFile;
				DialogResult = DialogResult.Abort;
			}
		}
	}
}
