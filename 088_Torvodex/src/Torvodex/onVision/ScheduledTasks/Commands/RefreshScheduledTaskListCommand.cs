/*
 * A command that repeats the scheduled-task fetch of GetScheduledTasksCommand. It passes the view
 * model, client and both callbacks straight to the base class, and only adds rules about when it
 * may run.
 */
using System;
using Torvodex.onVision.ScheduledTasks.ViewModels;
using System.Windows.Input;
using System.ComponentModel;

namespace Torvodex.onVision.ScheduledTasks.Commands
{
    public class RefreshScheduledTaskListCommand : GetScheduledTasksCommand
    {
        #region Constructor(s)

        /// <summary>
        /// Protected, so other code gets instances through GetCommand as a plain ICommand.
        /// </summary>
        protected RefreshScheduledTaskListCommand(ScheduledTasksViewModel viewModel, ScheduledTasksService.ScheduledTasksServiceClient client, EventHandler<EventArgs> completed, EventHandler<AsyncCompletedEventArgs> failed)
            : base(viewModel, client, completed, failed)
        {
        }

        #endregion

        #region Factory Method(s)

        public static ICommand GetCommand(ScheduledTasksViewModel viewModel, ScheduledTasksService.ScheduledTasksServiceClient client, EventHandler<EventArgs> completed, EventHandler<AsyncCompletedEventArgs> failed)
        {
            return new RefreshScheduledTaskListCommand(viewModel, client, completed, failed);
        }

        #endregion

        #region Overrides of ICommand

        /// <summary>
        /// Returns false while the view model is locked or editing, and true otherwise. The
        /// parameter is ignored.
        /// </summary>
        public override bool CanExecute(object parameter)
        {
            if (ViewModel.IsLocked)
                return false;

            if (ViewModel.IsEditing)
                return false;

            return true;
        }

        #endregion
    }
}
