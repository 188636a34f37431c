// Missing from the tree: the administration snap-in's environment (product name, registry
// application name, field lengths, the SQL Server files a new repository is made from) and its
// message boxes.
using System;
using System.IO;
using System.Windows.Forms;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace AlnoLix.Admin.SnapIn
{
	public enum QuestionResult
	{
		Yes,
		No,
		Cancel
	}

	public sealed class SnapinEnvironment
	{
		private static readonly SnapinEnvironment _singleton = new SnapinEnvironment();

		public static SnapinEnvironment Singleton
		{
			get { return _singleton; }
		}

		private SnapinEnvironment()
		{
			Messages = new SnapinMessages(this);
			ProductName = "Repository Administration";
			RegistryAppName = "AdminSnapIn";
			NameMaxLength = 128;
			DescriptionMaxLength = 255;
			string dir = AppDomain.CurrentDomain.BaseDirectory;
			SqlServerInitializeScriptFile = Path.Combine(dir, "Database", "CreateRepository.sql");
			SqlServerBinaryFile = Path.Combine(dir, "Database", "Repository.mdf");
		}

		public SnapinMessages Messages { get; private set; }
		public string ProductName { get; set; }
		public string RegistryAppName { get; set; }
		public int NameMaxLength { get; set; }
		public int DescriptionMaxLength { get; set; }
		/// <summary>In simple mode new registrations go to the machine configuration without a choice.</summary>
		public bool SimpleMode { get; set; }
		public string SqlServerInitializeScriptFile { get; set; }
		public string SqlServerBinaryFile { get; set; }
	}

	/// <summary>The snap-in's message boxes; errors are also written to the log.</summary>
	public sealed class SnapinMessages
	{
		private readonly SnapinEnvironment m_Environment;

		internal SnapinMessages(SnapinEnvironment environment)
		{
			m_Environment = environment;
		}

		public void Error(Exception exception)
		{
			Error(exception.Message, exception);
		}

		public void Error(string message, Exception exception)
		{
			if (!(exception is DWCoreException))
				LOG.WriteError(exception);
			MessageBox.Show(message, m_Environment.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
		}

		public QuestionResult Question(string message)
		{
			return MessageBox.Show(message, m_Environment.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes
				? QuestionResult.Yes
				: QuestionResult.No;
		}
	}
}
