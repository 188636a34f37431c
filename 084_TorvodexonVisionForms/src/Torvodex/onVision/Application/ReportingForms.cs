/*
 * Shows a modal language picker over the session's main window and returns the chosen position in
 * the project's language list.
 */
namespace Torvodex.onVision.Application
{
  using System.Windows.Forms;

  /// <summary>The reporting dialogs a run-time session opens.</summary>
  public sealed class ReportingForms
  {
    private readonly OVSession session;

    public ReportingForms(OVSession session)
    {
      this.session = session;
    }

    /// <summary>
    /// Lets the user choose one of the project's languages; the index of the chosen language, or
    /// -1 where the dialog was cancelled.
    /// </summary>
    public int LanguagesForm()
    {
      // Service may return no project, in which case the list stays empty and the method returns
      // -1.
      AlnoLix.Tree.Project project = session.Connection.Connection.Project.Service<AlnoLix.Tree.Project>();
      // The using blocks dispose the form and its controls after the index has been read.
      using (Form form = new Form())
      using (ListBox list = new ListBox())
      using (Button ok = new Button())
      using (Button cancel = new Button())
      {
        form.Text = "Languages";
        form.FormBorderStyle = FormBorderStyle.FixedDialog;
        form.StartPosition = FormStartPosition.CenterParent;
        form.MinimizeBox = false;
        form.MaximizeBox = false;
        form.ShowInTaskbar = false;
        list.Dock = DockStyle.Top;
        if (project != null)
        {
          foreach (AlnoLix.Tree.ProjectLanguage language in project.ProjectLanguages)
            list.Items.Add(language.Name);
        }
        // The first language is preselected, so pressing OK without changing the selection returns
        // 0.
        if (list.Items.Count > 0)
          list.SelectedIndex = 0;
        ok.Text = "OK";
        ok.DialogResult = DialogResult.OK;
        ok.Dock = DockStyle.Bottom;
        cancel.Text = "Cancel";
        cancel.DialogResult = DialogResult.Cancel;
        cancel.Dock = DockStyle.Bottom;
        form.Controls.Add(list);
        form.Controls.Add(cancel);
        form.Controls.Add(ok);
        form.AcceptButton = ok;
        form.CancelButton = cancel;
        // A cancelled dialog and an empty list both give -1. Otherwise the index follows the order
        // of ProjectLanguages.
        if (form.ShowDialog(session.Application.Context.MainWindow) != DialogResult.OK || list.SelectedIndex < 0)
          return -1;
        return list.SelectedIndex;
      }
    }
  }
}
