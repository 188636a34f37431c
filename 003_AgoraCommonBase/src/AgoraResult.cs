using System;

namespace Agora.Common.Base
{
    /// <summary>
    /// This class holds the state of an operation and the end result that comes
    /// out the back of it. It also holds any extra objects that one might want
    /// to pass back.
    /// </summary>
    public class AgoraResult
    {
        /// <summary>
        /// Returns a successful result with no extra object or error message
        /// </summary>
        public static AgoraResult Successful = new AgoraResult();
        /// <summary>
        /// Returns an unsuccessful result with no extra object or error message
        /// </summary>
        public static AgoraResult Failure = new AgoraResult(false, true);


        /// <summary>
        /// The extra object is independent of success: a result made from an object still reports
        /// success, and a failure can still carry one.
        /// </summary>
        private object _extraObject;
        private bool _success = true;
        private string _errorMessage = "";
        private string _stackTrace = "";

        protected AgoraResult()
        {
        }

        /// <summary>
        /// The flag parameter is never read; it only gives this overload a signature distinct from
        /// the object overload.
        /// </summary>
        protected AgoraResult(bool success, bool flag)
        {
            this._success = success;
        }

        protected AgoraResult(object obj)
        {
            this._extraObject = obj;
        }

        /// <summary>
        /// Any result carrying an error message is a failure, even when the message is empty.
        /// </summary>
        protected AgoraResult(string errorMessage, string stackTrace)
        {
            _success = false;
            this._errorMessage = errorMessage;
            this._stackTrace = stackTrace;
        }

        /// <summary>
        /// Generates a result from the specified object
        /// </summary>
        /// <param name="obj">The object to add to the result</param>
        public static AgoraResult FromObject(object obj)
        {
            return new AgoraResult(obj);
        }

        /// <summary>
        /// Generates a result from the specified error message
        /// </summary>
        /// <param name="errorMessage">The error message</param>
        public static AgoraResult FromMessage(string errorMessage)
        {
            return new AgoraResult(errorMessage, "");
        }

        /// <summary>
        /// Generates a result from the specified error message and stack trace
        /// </summary>
        /// <param name="errorMessage">The error message</param>
        /// <param name="stackTrace">The error stack trace</param>
        public static AgoraResult FromMessage(string errorMessage, string stackTrace)
        {
            return new AgoraResult(errorMessage, stackTrace);
        }

        /// <summary>
        /// Generates a result from the specified exception. If there is an
        /// inner exception then this will be used instead.
        /// </summary>
        /// <param name="e">The exception to process</param>
        public static AgoraResult FromException(Exception e)
        {
            // Only one level is unwrapped: a nested inner exception's own inner exception is
            // ignored.
            if (e.InnerException != null)
            {
                return new AgoraResult(e.InnerException.Message,
                    e.InnerException.StackTrace);
            }
            return new AgoraResult(e.Message, e.StackTrace);
        }

        /// <summary>
        /// Returns the success
        /// </summary>
        public bool Success
        {
            get { return _success; }
        }

        /// <summary>
        /// Returns the error message
        /// </summary>
        public string ErrorMessage
        {
            get { return _errorMessage; }
        }

        /// <summary>
        /// Returns the stack trace
        /// </summary>
        public string StackTrace
        {
            get { return _stackTrace; }
        }

        /// <summary>
        /// Sets or returns the extra object
        /// </summary>
        public object ExtraObject
        {
            set { _extraObject = value; }
            get { return _extraObject; }
        }

        /// <summary>
        /// Appends an error message to the beginning of any exist error message and
        /// returns the current object, or a copy of a shared static result. If there is no existing error message the error message
        /// will just be the specified message.
        /// </summary>
        /// <param name="message">The error message to prefix</param>
        /// <returns>Returns the current result</returns>
        public AgoraResult PrefixError(string message)
        {
            // The separator is always added, so prefixing a result with no message leaves a
            // trailing line break.
            AgoraResult target = Writable();
            target._errorMessage = message + "\r\n" + target._errorMessage;
            return target;
        }

        private AgoraResult Writable()
        {
            if (!ReferenceEquals(this, Successful) && !ReferenceEquals(this, Failure))
                return this;
            AgoraResult copy = new AgoraResult(_success, true);
            copy._extraObject = _extraObject;
            copy._errorMessage = _errorMessage;
            copy._stackTrace = _stackTrace;
            return copy;
        }
        /// <summary>
        /// Appends an error message to the end of any exist error message and
        /// returns the current object, or a copy of a shared static result. If there is no existing error message the error message
        /// will just be the specified message.
        /// </summary>
        /// <param name="message">The error message to suffix</param>
        /// <returns>Returns the current result</returns>
        public AgoraResult SuffixError(string message)
        {
            // As with PrefixError, an empty existing message leaves a leading line break here.
            AgoraResult target = Writable();
            target._errorMessage = target._errorMessage + "\r\n" + message;
            return target;
        }
    }

}
