using System;

namespace Torvodex.Reporting.DatabaseInterfaces
{
	using Torvodex.Reporting.Common;
	using Torvodex.Reporting.Common.Exceptions;

	/// <summary>
	/// Implementuje fabrykę wyjątków.
	/// </summary>
	public class DriverExceptionFactory : IExceptionFactory
	{
		/// <summary>
		/// Tworzy wyjątek.
		/// </summary>
		/// <param name="description">opis wyjątku</param>
		/// <param name="root">obiekt modelu przy którym wjątek wystąpił</param>
		/// <returns>Obiekt wyjątku</returns>
		public ReportingException CreateException(string description, IObjectModelRoot root)
		{
			return new DriverException(description, root);
		}
	}

    /// <summary>
    /// RTF: Class
    /// </summary>
    public class DriverException : ReportingException
    {
		/// <summary>
		/// RTF: Constructor
		/// </summary>
		/// <param name="description">RTF: variable</param>
		/// <param name="root">RTF: variable</param>
        public DriverException(String description, IObjectModelRoot root)
            : base(root, description)
        {
        }
    }
}
