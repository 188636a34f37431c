/*
 * Holds the editor's shared state as five properties, each raising PropertyChanged only when its
 * value really changes. The two flags compare by value; the context, task list and definition
 * compare by reference, so assigning a new object with equal content still notifies, while
 * assigning the same instance again does not. Listeners such as the commands therefore see exactly
 * one notification per real change; the command tests count one CanExecuteChanged for each flip of
 * IsLocked or IsEditing.
 */
using System.Collections.ObjectModel;
using System.ComponentModel;
using Torvodex.onVision.ScheduledTasks.ScheduledTasksService;

namespace Torvodex.onVision.ScheduledTasks.ViewModels
{
    /// <summary>
    /// State of the scheduled-tasks editor that its commands and the proxies read: the service
    /// context, the task list, the task being edited and the locked (busy) and editing states.
    /// </summary>
    public class ScheduledTasksViewModel : INotifyPropertyChanged
    {
        private bool _isLocked;
        private bool _isEditing;
        private ScheduledTasksContext _tasksContext;
        private ObservableCollection<ScheduledTask> _scheduledTasks;
        private ScheduledTaskDefinition _taskDefinition;

        public bool IsLocked
        {
            get { return _isLocked; }
            set
            {
                // Without this guard, setting true twice would raise two notifications, and
                // listeners that count or re-query on each change would run needlessly.
                if (value != _isLocked)
                {
                    _isLocked = value;
                    RaisePropertyChanged("IsLocked");
                }
            }
        }

        public bool IsEditing
        {
            get { return _isEditing; }
            set
            {
                if (value != _isEditing)
                {
                    _isEditing = value;
                    RaisePropertyChanged("IsEditing");
                }
            }
        }

        public ScheduledTasksContext TasksContext
        {
            get { return _tasksContext; }
            set
            {
                // Reference comparison: a fresh context equal in content still notifies bindings,
                // and null to null stays silent.
                if (!ReferenceEquals(value, _tasksContext))
                {
                    _tasksContext = value;
                    RaisePropertyChanged("TasksContext");
                }
            }
        }

        /// <summary>
        /// Null until a list is assigned; the not-logged-in test expects it to remain null after a
        /// failed refresh.
        /// </summary>
        public ObservableCollection<ScheduledTask> ScheduledTasks
        {
            get { return _scheduledTasks; }
            set
            {
                if (!ReferenceEquals(value, _scheduledTasks))
                {
                    _scheduledTasks = value;
                    RaisePropertyChanged("ScheduledTasks");
                }
            }
        }

        public ScheduledTaskDefinition TaskDefinition
        {
            get { return _taskDefinition; }
            set
            {
                if (!ReferenceEquals(value, _taskDefinition))
                {
                    _taskDefinition = value;
                    RaisePropertyChanged("TaskDefinition");
                }
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        protected void RaisePropertyChanged(string propertyName)
        {
            // Copying the delegate to a local keeps a handler removed between the null check and
            // the call from leaving a null delegate to invoke.
            PropertyChangedEventHandler propertyChanged = PropertyChanged;
            if (propertyChanged != null)
            {
                propertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
    }
}
