namespace Torvodex.onVision.Forms {
using Torvodex.Reporting.ObjectModel;
using Torvodex.Reporting.ObjectModel.onVision;
using AlnoLix.ObjectModel;
using Torvodex.Common.Tools;


/// <summary>
/// Temporary task for either task query validation or manual execution
/// </summary>
public sealed class RunnableLocalTask : EasyDispose
{
	/// <summary>
	/// Creates a new task wrapper over existing task
	/// </summary>
	/// <param name="task">Task</param>
	public RunnableLocalTask(IScheduledTask task)
	{
		this.Task = task;
	}		

	/// <summary>
	/// Creates a local test task for a book
	/// </summary>
	/// <param name="book">Book</param>
    /// <param name="type">Task type</param>
    /// <param name="format">Export format</param>
	public RunnableLocalTask(IBook book, ScheduleType type, ScheduleOutputFormat format = ScheduleOutputFormat.PDF_Portable)
	{
        this.OriginalBook = book;
        // Books usable for bursting get a generic local task with the book assigned. Others are
        // created from the book directly.
        if (book.CanUseForBursting)
        {
            this.Task = book.Parent.Catalog.ScheduledTasks.CreateLocalTask(type);
            this.Task.Book.AssignBook(book);
        }
        else
            this.Task = book.Parent.Catalog.ScheduledTasks.CreateLocalTask(book, type);
        // Options is set only for Publish tasks and stays null otherwise.
        if (type == ScheduleType.Publish)
		{
            var exportDef = this.Task.Definition as IScheduledTaskExport;
            Task.OutputFormat = format;
			exportDef.DeliveryTarget = FileDeliveryTarget.Local;
			this.Options = new TaskExportOptions();
		}
	}

	/// <summary>
	/// Creates a local test task for a report
	/// </summary>
	/// <param name="report">Report</param>
	/// <param name="type">Task type</param>
    /// <param name="format">Export format</param>
	public RunnableLocalTask(IReportBase report, ScheduleType type, ScheduleOutputFormat format = ScheduleOutputFormat.PDF_Portable)
	{
		switch (report.Type)
		{
			case (ReportType.Standard):
				this.Task = report.Parent.Catalog.ScheduledTasks.CreateLocalTask(report as IReport, type);
				break;
			case (ReportType.Link):
				this.Task = report.Parent.Catalog.ScheduledTasks.CreateLocalTask(report as IReportLink, type);
				break;
			case (ReportType.Snapshot):
				this.Task = report.Parent.Catalog.ScheduledTasks.CreateLocalTask(report as IReportSnapshot, type);
				break;
			default:
				// Only standard, link and snapshot reports can be wrapped.
				throw new System.ArgumentException("Wrong report type.");
		}
		// The report layout is taken as presented.
		this.Task.Book.Definition.ReportLayoutMode = ReportLayoutMode.UseAsPresented;
		if (type == ScheduleType.Publish)
		{
			var exportDef = this.Task.Definition as IScheduledTaskExport;
			exportDef.DeliveryTarget = FileDeliveryTarget.Local;
			this.Task.OutputFormat = format;
			// Report exports overwrite existing files. Book exports leave this setting unchanged.
			exportDef.OverwriteFiles = true;
			this.Options = new TaskExportOptions(report.LocalizedName);
		}
	}

    /// <summary>
    /// Instance of loaded, but not executed task
    /// </summary>
    public IScheduledTask Task { get; private set; }

	/// <summary>
	/// Options for starting task
	/// </summary>
	public TaskExecutionOptions Options { get; set; }

    /// <summary>
    /// Book the task was created for
    /// </summary>
    internal IBook OriginalBook { get; private set; }

	/// <summary>
	/// EasyDisposePattern : freeing managed resources
	/// </summary>
	protected override void DestroyManagedResources()
	{
		// Deletes the temporary task from the repository. A new-book task first refreshes its book
		// definition. Clearing Task makes a second dispose a no-op.
		if (this.Task != null)
		{
            if (Task.Book.Type == ScheduledTaskBookType.NewBook)
                ((this.Task.Book.Definition as IBook) as IRepositoryObject).Refresh();
			((IRepositoryObject)(this.Task)).Delete();
			this.Task = null;
		}
		base.DestroyManagedResources();
	}
}
}
