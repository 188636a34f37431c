/*
 * Receives errors, warnings and information; MessageConsumer forwards bridge messages here by
 * level.
 */
using System;

namespace Dorveren.Reporting.DataProvider
{
	//
	// Error reporting interface
	public interface IErrorReporter
	{
		void Error(string error);
		void Error(Exception e);
		void Warning(string warning);
		void Information(string information);
	}
}
