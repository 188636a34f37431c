using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using Torvodex.onVision.ScheduledTasks.ScheduledTasksService;

namespace Torvodex.onVision.ScheduledTasks.Validators
{
    /// <summary>
    /// Keeps the validation errors of one object by property name (for INotifyDataErrorInfo). Each
    /// check replaces the errors of its property: none when it passes, its message when it fails.
    /// </summary>
    public class Validator
    {
        private readonly Dictionary<string, List<string>> _errors = new Dictionary<string, List<string>>();

        public event EventHandler<DataErrorsChangedEventArgs> ErrorsChanged;

        public bool HasErrors
        {
            get { return _errors.Count > 0; }
        }

        public IEnumerable GetErrors(string propertyName)
        {
            List<string> errors;
            if (propertyName != null && _errors.TryGetValue(propertyName, out errors))
            {
                return errors;
            }
            return null;
        }

        public void Clear()
        {
            var properties = new List<string>(_errors.Keys);
            _errors.Clear();
            foreach (string propertyName in properties)
            {
                OnErrorsChanged(propertyName);
            }
        }

        /// <summary>
        /// Fails for null and for an empty or blank string.
        /// </summary>
        public bool Required(string propertyName, string message, object value)
        {
            bool valid = value != null;
            string text = value as string;
            if (text != null)
            {
                valid = !String.IsNullOrWhiteSpace(text);
            }
            return SetResult(propertyName, message, valid);
        }

        /// <summary>
        /// Fails when the collection is missing or holds fewer than minLength items.
        /// </summary>
        public bool MinLength(string propertyName, string message, ICollection value, int minLength)
        {
            return SetResult(propertyName, message, value != null && value.Count >= minLength);
        }

        /// <summary>
        /// Fails when no output type (print or export) is chosen.
        /// </summary>
        public bool ValidateType(string propertyName, string message, ScheduleType value)
        {
            return SetResult(propertyName, message, value != ScheduleType.Unknown);
        }

        protected bool SetResult(string propertyName, string message, bool valid)
        {
            bool hadErrors = _errors.Remove(propertyName);
            if (!valid)
            {
                _errors[propertyName] = new List<string> { message };
            }
            if (hadErrors || !valid)
            {
                OnErrorsChanged(propertyName);
            }
            return valid;
        }

        protected void OnErrorsChanged(string propertyName)
        {
            EventHandler<DataErrorsChangedEventArgs> errorsChanged = ErrorsChanged;
            if (errorsChanged != null)
            {
                errorsChanged(this, new DataErrorsChangedEventArgs(propertyName));
            }
        }
    }
}
