/*
 * Wraps an exception factory bound to one object-model root, turning description strings into
 * exceptions and optionally throwing them at once.
 */
using System;

using AlnoLix.ObjectModel;

namespace Torvodex.Reporting.Common.Exceptions
{
    /// <summary>
    /// Creates and throws exceptions through an exception factory.
    /// </summary>
    public class ReportingExceptionBuilder<T> : IReportingExceptionBuilder
        where T : IExceptionFactory
    {
        private IObjectModelRoot _root;
        private IExceptionFactory _factory;

        public ReportingExceptionBuilder(IObjectModelRoot root, IExceptionFactory factory)
        {
            _root = root;
            _factory = factory;
        }

        public void Throw(string description)
        {
            // Never returns normally; the created exception is always thrown.
            throw Create(description);
        }

        public void Throw(string description, Exception e)
        {
            throw Create(description, e);
        }

        public Exception Create(string description)
        {
            return _factory.CreateException(description, _root);
        }

        public Exception Create(string description, Exception e)
        {
            // The cause is flattened into text, e.g. "Load failed\nException :\n" followed by its
            // full ToString, and is not attached as an inner exception.
            string message = description + "\nException :\n" + e.ToString();
            return _factory.CreateException(message, _root);
        }
    }
}
