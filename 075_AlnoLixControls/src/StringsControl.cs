using System;
using System.Collections.Generic;
using System.Windows.Forms;
using AlnoLix.Tree;
using Torvodex.Common.Controls;
using Torvodex.Common.ObjectModel;

namespace AlnoLix.Controls
{
	/// <summary>How the strings control lays out its list.</summary>
	public enum StringsControlViewMode
	{
		Default
	}

	/// <summary>The actions of the strings control that a host can disable.</summary>
	public enum StringsControlCommand
	{
		InsertProjectStringReference,
		Preview,
		Rename,
		Delete,
		Undelete,
		Cut,
		InsertBaseStringTable,
		InsertBaseString
	}

	/// <summary>Where the strings control reports its problems and asks its questions.</summary>
	public interface IStringsControlErrorHandler
	{
		void Info(string message);
		DialogResult Question(string question);
		void Warning(string message, Exception e);
		void Error(string message, Exception e);
	}

	/// <summary>A project string the user changed.</summary>
	public class ProjectSharedStringEventArgs : EventArgs
	{
		public ProjectSharedStringEventArgs(ProjectSharedString projectSharedString)
		{
			ProjectSharedString = projectSharedString;
		}

		public ProjectSharedString ProjectSharedString { get; private set; }
	}

	/// <summary>
	/// The string table of a project: one row a string with its name, type and text in the current
	/// language (or in every language of the project). The text is edited in place; Commit stores
	/// the edited strings, Cancel drops the edits.
	/// </summary>
	public class StringsControl : UserControl
	{
		private readonly ListView list = new ListView();
		private readonly HashSet<StringsControlCommand> disabled = new HashSet<StringsControlCommand>();
		private readonly Dictionary<ProjectSharedString, string> edits = new Dictionary<ProjectSharedString, string>();
		private readonly List<ProjectLanguage> shownLanguages = new List<ProjectLanguage>();
		private SelectionMode selectionMode = SelectionMode.One;
		private bool showNameColumn = true;
		private bool showTypeColumn = true;
		private bool showAllLanguages;

		public StringsControl()
		{
			list.Dock = DockStyle.Fill;
			list.View = View.Details;
			list.FullRowSelect = true;
			list.HideSelection = false;
			list.MultiSelect = false;
			list.DoubleClick += OnListDoubleClick;
			Controls.Add(list);
		}

		public StringsControlViewMode ViewMode { get; set; }

		public Project Project { get; set; }

		public ProjectLanguage CurrentLanguage { get; set; }

		public IMessages Messages { get; set; }

		/// <summary>The type new strings get.</summary>
		public EProjectSharedStringType NewStringType { get; set; }

		public SelectionMode SelectionMode
		{
			get { return selectionMode; }
			set
			{
				selectionMode = value;
				list.MultiSelect = value == SelectionMode.MultiSimple || value == SelectionMode.MultiExtended;
			}
		}

		public bool ShowNameColumn
		{
			get { return showNameColumn; }
			set { showNameColumn = value; }
		}

		public bool ShowTypeColumn
		{
			get { return showTypeColumn; }
			set { showTypeColumn = value; }
		}

		/// <summary>Whether a text column is shown for every language of the project, not only the current one.</summary>
		public bool ShowAllLanguages
		{
			get { return showAllLanguages; }
			set { showAllLanguages = value; }
		}

		public event EventHandler<ProjectSharedStringEventArgs> StringEdited;

		public event EventHandler<EventArgs> HelpClicked;

		public void DisableAction(StringsControlCommand command)
		{
			disabled.Add(command);
		}

		public bool IsActionEnabled(StringsControlCommand command)
		{
			return !disabled.Contains(command);
		}

		/// <summary>The string of the (first) selected row; null where none is selected.</summary>
		public object SelectedString
		{
			get { return list.SelectedItems.Count > 0 ? list.SelectedItems[0].Tag : null; }
			set
			{
				foreach (ListViewItem item in list.Items)
					item.Selected = item.Tag == value;
			}
		}

		/// <summary>Lists the strings of the project.</summary>
		public void Fill(StringType type)
		{
			list.BeginUpdate();
			try
			{
				list.Items.Clear();
				list.Columns.Clear();
				shownLanguages.Clear();
				if (showNameColumn)
					list.Columns.Add("Name", 150);
				if (showTypeColumn)
					list.Columns.Add("Type", 100);
				if (Project == null)
					return;
				if (showAllLanguages)
				{
					foreach (ProjectLanguage language in Project.ProjectLanguages)
						shownLanguages.Add(language);
				}
				else if (CurrentLanguage != null)
					shownLanguages.Add(CurrentLanguage);
				foreach (ProjectLanguage language in shownLanguages)
					list.Columns.Add(language.Name, 200);

				foreach (ProjectSharedString sharedString in Project.ProjectSharedStrings)
				{
					List<string> cells = new List<string>();
					if (showNameColumn)
						cells.Add(sharedString.Name);
					if (showTypeColumn)
						cells.Add(sharedString.ProjectSharedStringTypeEnum.ToString());
					foreach (ProjectLanguage language in shownLanguages)
						cells.Add(sharedString.GetStringValue(language));
					ListViewItem item = new ListViewItem(cells.ToArray());
					item.Tag = sharedString;
					list.Items.Add(item);
				}
			}
			finally
			{
				list.EndUpdate();
			}
		}

		/// <summary>Stores the edited texts; a string that can't be stored is reported to Messages.</summary>
		public void Commit()
		{
			foreach (KeyValuePair<ProjectSharedString, string> edit in edits)
			{
				try
				{
					if (!edit.Key.Update())
						throw new InvalidOperationException(edit.Key.Name);
					if (StringEdited != null)
						StringEdited(this, new ProjectSharedStringEventArgs(edit.Key));
				}
				catch (Exception e)
				{
					if (Messages != null)
						Messages.Error(e.Message, e);
				}
			}
			edits.Clear();
		}

		/// <summary>Drops the edits and reads the edited strings again.</summary>
		public void Cancel()
		{
			foreach (ProjectSharedString sharedString in edits.Keys)
				sharedString.Refresh(false);
			edits.Clear();
		}

		private void OnListDoubleClick(object sender, EventArgs e)
		{
			ProjectSharedString sharedString = SelectedString as ProjectSharedString;
			if (sharedString == null || disabled.Contains(StringsControlCommand.Rename) || sharedString.IsReadOnly)
				return;
			string name = sharedString.Name;
			using (Form form = new Form())
			using (TextBox box = new TextBox())
			using (Button ok = new Button())
			{
				form.Text = name;
				form.FormBorderStyle = FormBorderStyle.FixedDialog;
				form.StartPosition = FormStartPosition.CenterParent;
				box.Dock = DockStyle.Top;
				box.Text = name;
				ok.Text = "OK";
				ok.DialogResult = DialogResult.OK;
				ok.Dock = DockStyle.Bottom;
				form.Controls.Add(box);
				form.Controls.Add(ok);
				form.AcceptButton = ok;
				if (form.ShowDialog(this) != DialogResult.OK || box.Text == name)
					return;
				sharedString.Name = box.Text;
				edits[sharedString] = box.Text;
				if (showNameColumn)
					list.SelectedItems[0].SubItems[0].Text = box.Text;
			}
		}

		protected override void OnHelpRequested(HelpEventArgs hevent)
		{
			if (HelpClicked != null)
			{
				HelpClicked(this, EventArgs.Empty);
				hevent.Handled = true;
			}
			base.OnHelpRequested(hevent);
		}
	}
}
