/*
 * Modal dialog that hosts a StringsControl for browsing or picking project shared strings in the
 * current project language. The constructor builds and configures the control under a wait cursor,
 * limits the available commands according to StringTableMode, and restores the ShowAllLanguages
 * setting from the current user's registry. When the dialog closes with OK, the control's pending
 * changes are committed; in SelectString mode a selection is required first. Any other result
 * cancels the changes. Either way the ShowAllLanguages setting is written back. ProcessDialogKey
 * keeps Enter inside a nested text box from closing the dialog through the OK button.
 */
namespace Torvodex.onVision.Forms
{
  using System;
  using System.ComponentModel;
  using System.Windows.Forms;
  using Microsoft.Win32;

  using Torvodex.Common.Controls;
  using Torvodex.Reporting.Common;
  using Resources;
  using Torvodex.Reporting.Controls;
  using Torvodex.Common.ObjectModel;
  using AlnoLix.ObjectModel;
  using Torvodex.Reporting.OlapObjectModel;
  using AlnoLix.Controls;
  using AlnoLix.Tree;

  /// <summary>
  /// StringTableForm.
  /// </summary>
  public class StringTableForm : Form
  {
    /// <summary>
    /// The necessary designer variable.
    /// </summary>
    private IContainer components;
    private Panel panelStringTable;
    private Button buttonOK;
    private Button buttonCancel;
    private Button buttonHelp;
    private IApplicationConnection appConnection;

    /// <summary>
    /// Adapts IApplicationMessages to IStringsControlErrorHandler. Questions are asked with Yes/No
    /// buttons, and warnings and errors push their exception onto the message stack before the text
    /// is shown.
    /// </summary>
    private class ErrorHandler: IStringsControlErrorHandler
    {
      public ErrorHandler(IApplicationMessages _messages)
      {
        messages = _messages;
      }

      #region IStringsControlErrorHandler Members

      public void Info(string message)
      {
        messages.Information(message);
      }

      /// <summary>
      /// Only a Yes answer maps to DialogResult.Yes; every other QuestionResult becomes No.
      /// </summary>
      public DialogResult Question( string question )
      {
        if (messages.Question(QuestionButtons.YesNo, question) != QuestionResult.Yes)
          return DialogResult.No;
        return DialogResult.Yes;
      }

      public void Warning(string message, Exception e)
      {
        messages.Stack.Add(e);
        messages.Warning(message);
      }

      public void Error(string message, Exception e)
      {
        messages.Stack.Add(e);
        messages.Error(message);
      }

      #endregion

      private IApplicationMessages messages;
    }

    /// <summary>
    /// StringTable form 
    /// </summary>
    /// <param name="connection">
    /// Application connection 
    /// </param>
    /// <param name="tableMode">
    /// Mode
    /// </param>
    public StringTableForm(IApplicationConnection connection, StringTableMode tableMode)
    {
      this.appConnection = connection;
      this.mode = tableMode;
      // The whole setup, including InitializeComponent and the final Fill, runs inside the
      // wait-cursor callback, so the cursor shows busy while the control is built and filled.
      UIHelper.WithWaitCursor(() =>
      {
        InitializeComponent();
        IApplicationInfo appInfo = connection.Parent.ApplicationInfo;
        FormsManager formManager = new FormsManager(this, appInfo.RegistryRoot + appInfo.ShortVersion);

        this.stringTable = new StringsControl();
        this.stringTable.ViewMode = StringsControlViewMode.Default;
        this.stringTable.Project = this.appConnection.Project.Service<Project>();
        this.stringTable.CurrentLanguage = this.appConnection.CommonSubSystem.Language.Service<ProjectLanguage>();
        this.stringTable.Dock = DockStyle.Fill;
        this.stringTable.BorderStyle = BorderStyle.None;
        this.stringTable.SelectionMode = SelectionMode.One;
        this.stringTable.ShowNameColumn = true;
        this.stringTable.Messages = this.appConnection.Parent.Messages;
        this.stringTable.NewStringType = EProjectSharedStringType.BaseString;
        // These two commands are disabled in every mode. The switch below adds the restrictions
        // for the chosen mode.
        this.stringTable.DisableAction(StringsControlCommand.InsertProjectStringReference);
        this.stringTable.DisableAction(StringsControlCommand.Preview);
        switch (mode)
        {
          case StringTableMode.BrowseStrings:
            this.stringTable.ShowTypeColumn = true;
            break;
          // SelectString turns the control into a picker: the type column is hidden, and renaming,
          // deleting, undeleting, cutting and inserting base strings or base string tables are
          // disabled. A mode matching neither case keeps only the settings made above.
          case StringTableMode.SelectString:
            {
              this.stringTable.ShowTypeColumn = false;
              this.stringTable.DisableAction(StringsControlCommand.Rename);
              this.stringTable.DisableAction(StringsControlCommand.Delete);
              this.stringTable.DisableAction(StringsControlCommand.Undelete);
              this.stringTable.DisableAction(StringsControlCommand.Cut);
              this.stringTable.DisableAction(StringsControlCommand.InsertBaseStringTable);
              this.stringTable.DisableAction(StringsControlCommand.InsertBaseString);
            }
            break;
        }
        // The control's own help request and the form's Help button both open the same help topic
        // through help_Click.
        this.stringTable.StringEdited += new EventHandler<ProjectSharedStringEventArgs>(stringTable_StringEdited);
        this.stringTable.HelpClicked += new EventHandler<EventArgs>(help_Click);
        this.panelStringTable.Controls.Add(stringTable);
        // Defaults to true when the value cannot be read. OpenSubKey returns null for a missing
        // key, the resulting exception is caught, and finally still applies the current value.
        bool showAllLanguages = true;
        try
        {
          RegistryKey regKey = Registry.CurrentUser.OpenSubKey(StringTableForm.regShowAllLanguagesKey);
          showAllLanguages = Convert.ToBoolean(regKey.GetValue(StringTableForm.regShowAllLanguagesVal, true));
        }
        catch (Exception)
        {
        }
        finally
        {
          this.stringTable.ShowAllLanguages = showAllLanguages;
        }
        // Filling happens last, after the project, language, view and column options are in place.
        this.stringTable.Fill(StringType.FreeString);
      });
    }

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose( bool disposing )
    {
      if( disposing && (components != null) )
      {
        components.Dispose();
      }
      base.Dispose( disposing );
    }

    #region Windows Form Designer generated code
    /// <summary>
    /// Required method for Designer support - do not modify 
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(StringTableForm));
      this.panelStringTable = new System.Windows.Forms.Panel();
      this.buttonOK = new System.Windows.Forms.Button();
      this.buttonCancel = new System.Windows.Forms.Button();
      this.buttonHelp = new System.Windows.Forms.Button();
      this.SuspendLayout();
      // 
      // panelStringTable
      // 
      resources.ApplyResources(this.panelStringTable, "panelStringTable");
      this.panelStringTable.Name = "panelStringTable";
      // 
      // buttonOK
      // 
      resources.ApplyResources(this.buttonOK, "buttonOK");
      this.buttonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
      this.buttonOK.Name = "buttonOK";
      this.buttonOK.UseVisualStyleBackColor = true;
      // 
      // buttonCancel
      // 
      resources.ApplyResources(this.buttonCancel, "buttonCancel");
      this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      this.buttonCancel.Name = "buttonCancel";
      this.buttonCancel.UseVisualStyleBackColor = true;
      // 
      // buttonHelp
      // 
      resources.ApplyResources(this.buttonHelp, "buttonHelp");
      this.buttonHelp.Name = "buttonHelp";
      this.buttonHelp.UseVisualStyleBackColor = true;
      this.buttonHelp.Click += new System.EventHandler(this.help_Click);
      // 
      // StringTableForm
      // 
      this.AcceptButton = this.buttonOK;
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.CancelButton = this.buttonCancel;
      this.Controls.Add(this.buttonHelp);
      this.Controls.Add(this.buttonCancel);
      this.Controls.Add(this.buttonOK);
      this.Controls.Add(this.panelStringTable);
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "StringTableForm";
      this.ShowIcon = false;
      this.ShowInTaskbar = false;
      this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
      this.ResumeLayout(false);

    }
    #endregion


    /// <summary>
    /// Selected string
    /// </summary>
    public IString SelectedString
    {
      // Returns null when nothing is selected or the selection is not an IString.
      get
      {
        return stringTable.SelectedString as IString;
      }
      set
      {
        // A null value leaves the current selection unchanged. A value that is not a
        // ProjectSharedString is passed on as null by the 'as' cast.
        if (value != null)
          stringTable.SelectedString = value as ProjectSharedString;
      }
    }

    /// <summary>
    /// MultiSelection
    /// </summary>
    /// <remarks>
    /// Standard: SingleSelection
    /// </remarks>
    public Boolean MultiSelection
    {
      get
      {
        return stringTable.SelectionMode == SelectionMode.MultiSimple;
      }

      set
      {
        // true maps to MultiSimple and false to One. Reading back reports true only for
        // MultiSimple, so the constructor's One reads as false.
        stringTable.SelectionMode = value ? SelectionMode.MultiSimple : SelectionMode.One;

      }

    }
    private StringsControl stringTable;
    private StringTableMode mode;

    /// <summary>
    /// OnClosing
    /// </summary>
    /// <param name="e"></param>
    protected override void OnClosing(CancelEventArgs e)
    {
      // base.OnClosing runs first, so Closing handlers see the event before the commit or cancel
      // below.
      base.OnClosing(e);
      if (DialogResult == DialogResult.OK)
      {
        // Setting e.Cancel keeps the dialog open and skips both the commit and the registry write,
        // so the user can pick a string and press OK again.
        if (mode == StringTableMode.SelectString && stringTable.SelectedString == null)
        {
          e.Cancel = true;
          this.appConnection.Parent.Messages.Error(Strings.Error_StringTable_TextSelection); 
          return;
        }
        UIHelper.WithWaitCursor(() =>
        {
          this.stringTable.Commit();
        });
      }
      else
      {
        UIHelper.WithWaitCursor(() =>
        {
          this.stringTable.Cancel();
        });
      }
      // The current ShowAllLanguages choice is saved whatever the dialog result, with the key
      // opened writable. Any exception, including the one caused by a null key, is swallowed.
      try
      {
        RegistryKey regKey = Registry.CurrentUser.OpenSubKey(StringTableForm.regShowAllLanguagesKey, true);
        regKey.SetValue(StringTableForm.regShowAllLanguagesVal, this.stringTable.ShowAllLanguages);
      }
      catch (Exception)
      {
        //neglect
      }
    }

    private const string regShowAllLanguagesKey = @"Software\TORVODEX AG\OlapStudio\Settings";
    private const string regShowAllLanguagesVal = "ShowAllLanguages";

    private void help_Click(object sender, EventArgs e)
    {
      this.appConnection.Parent.ApplicationHelp.Open(HelpIDs.ProjectStringResourceTable);
    }

    /// <summary>
    /// Calls Refresh on the edited string through IString after the control reports an edit.
    /// </summary>
    private void stringTable_StringEdited(object sender, ProjectSharedStringEventArgs e)
    {
      (e.ProjectSharedString as IString).Refresh();
    }

    /// <summary>
    /// Enter becomes Keys.None only when focus sits in a TextBox two ContainerControl levels inside
    /// the string table. base.ProcessDialogKey then cannot treat it as a press of AcceptButton,
    /// which would close the form with OK. Enter pressed anywhere else still reaches buttonOK.
    /// </summary>
    protected override bool ProcessDialogKey(Keys keyData)
    {
      if (this.stringTable != null)
      {
        if (this.stringTable is ContainerControl)
        {
          if ((this.stringTable as ContainerControl).ActiveControl is ContainerControl)
          {
            if (((Control)(((this.stringTable as ContainerControl).ActiveControl as ContainerControl).ActiveControl))
              is TextBox)
            {
              if (keyData == Keys.Return)
                keyData = Keys.None;
            }
          }
        }
      }
      return base.ProcessDialogKey(keyData);
    }
  }
}
