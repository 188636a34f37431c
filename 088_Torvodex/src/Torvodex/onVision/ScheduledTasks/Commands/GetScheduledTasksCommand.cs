/*
 * Execute locks the view model and starts the asynchronous service call, passing the command
 * itself as user state. The client's completion handler ignores completions carrying any other
 * state, unlocks, and then either calls the failure callback or stores the result and calls the
 * completion callback. CanExecute follows IsLocked, and CanExecuteChanged is raised whenever
 * IsLocked or IsEditing changes.
 */
using System;
using System.ComponentModel;
using System.Windows.Input;
using Torvodex.onVision.ScheduledTasks.ScheduledTasksService;
using Torvodex.onVision.ScheduledTasks.ViewModels;

namespace Torvodex.onVision.ScheduledTasks.Commands
{
    /// <summary>
    /// Loads the scheduled-task list from the service into the view model. The view model stays
    /// locked while the call runs; completed is raised after the list is set, failed with the
    /// call's arguments when the service call failed (a fault) or was cancelled.
    /// </summary>
    public class GetScheduledTasksCommand : ICommand
    {
        /// <summary>
        /// Both callbacks are optional; a null callback is skipped.
        /// </summary>
        private readonly EventHandler<EventArgs> _completed;
        private readonly EventHandler<AsyncCompletedEventArgs> _failed;

        #region Constructor(s)

        protected GetScheduledTasksCommand(ScheduledTasksViewModel viewModel, ScheduledTasksServiceClient client, EventHandler<EventArgs> completed, EventHandler<AsyncCompletedEventArgs> failed)
        {
            ViewModel = viewModel;
            Client = client;
            _completed = completed;
            _failed = failed;

            // Every instance adds its own handler to the client, so each command on a shared
            // client sees every completion; hence the user-state check at 278.
            Client.GetScheduledTasksCompleted += Client_GetScheduledTasksCompleted;
            ViewModel.PropertyChanged += (s, e) =>
            {
                if (e.PropertyName == "IsLocked" || e.PropertyName == "IsEditing")
                {
                    OnCanExecuteChanged();
                }
            };
        }

        #endregion

        #region Factory Method(s)

        /// <summary>
        /// The constructor is protected, so outside code creates instances only through this
        /// factory.
        /// </summary>
        public static ICommand GetCommand(ScheduledTasksViewModel viewModel, ScheduledTasksServiceClient client, EventHandler<EventArgs> completed, EventHandler<AsyncCompletedEventArgs> failed)
        {
            return new GetScheduledTasksCommand(viewModel, client, completed, failed);
        }

        #endregion

        protected ScheduledTasksViewModel ViewModel { get; private set; }

        protected ScheduledTasksServiceClient Client { get; private set; }

        #region ICommand

        public event EventHandler CanExecuteChanged;

        public virtual bool CanExecute(object parameter)
        {
            return !ViewModel.IsLocked;
        }

        public void Execute(object parameter)
        {
            // The lock is set before the call starts, so CanExecute turns false while the call
            // runs. Execute itself does not check CanExecute.
            ViewModel.IsLocked = true;
            Client.GetScheduledTasksAsync(this);
        }

        #endregion

        private void Client_GetScheduledTasksCompleted(object sender, GetScheduledTasksCompletedEventArgs e)
        {
            // The client may be shared by several commands: only this command's call is handled.
            if (!ReferenceEquals(e.UserState, this))
            {
                return;
            }

            // Unlocked before both branches, so a failed or cancelled call also frees the command.
            ViewModel.IsLocked = false;

            // On an error or cancellation, e.Result would throw from RaiseExceptionIfNecessary, so
            // this check must come before it is read.
            if (e.Error != null || e.Cancelled)
            {
                if (_failed != null)
                {
                    _failed(this, e);
                }
                return;
            }

            ViewModel.ScheduledTasks = e.Result;

            if (_completed != null)
            {
                _completed(this, EventArgs.Empty);
            }
        }

        protected void OnCanExecuteChanged()
        {
            EventHandler canExecuteChanged = CanExecuteChanged;
            if (canExecuteChanged != null)
            {
                canExecuteChanged(this, EventArgs.Empty);
            }
        }
    }
}
