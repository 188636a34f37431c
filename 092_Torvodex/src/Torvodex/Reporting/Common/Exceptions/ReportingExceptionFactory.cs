/*
 * Builds a ReportingException from a description and a root. The constructor takes them in the
 * opposite order.
 */
using AlnoLix.ObjectModel;

namespace Torvodex.Reporting.Common.Exceptions
{
    class ReportingExceptionFactory : IExceptionFactory
    {
        #region Implementation of IExceptionFactory

        public ReportingException CreateException(string description, IObjectModelRoot root)
        {
            return new ReportingException(root, description);
        }

        #endregion
    }
}
