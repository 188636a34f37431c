using System.Collections.Generic;
using Dorveren.Reporting.DataProvider.Bridge;

namespace Dorveren.Reporting.DataProvider
{
	//
	// Consumer of callback messages from data provider
	//
	internal class MessageConsumer : IMessageCallback
	{
		// data members
		private IErrorReporter reporter;
		private bool throwExceptions;

		//
		// Construct message consumer
		public MessageConsumer(IErrorReporter _reporter, bool _throwExceptions)
		{
			reporter = _reporter;
			throwExceptions = _throwExceptions;
		}

		// Message emit event
		public void EmitMessage(IMessageCallback.MessageLevel level, string message)
		{
			// A reporter takes every message and nothing is thrown; without one, only Error-level
			// messages can raise exceptions.
			if (reporter != null)
			{
				// report messages to external caller
				switch (level)
				{
				case IMessageCallback.MessageLevel.Error:
					reporter.Error(message);
					break;
				case IMessageCallback.MessageLevel.Warning:
					reporter.Warning(message);
					break;
				case IMessageCallback.MessageLevel.Information:
					reporter.Information(message);
					break;
				}
			}
			else
			{
				// keep processing status locally
				if (throwExceptions)
				{
					// With no reporter and throwExceptions off, every message is dropped.
					if (level == IMessageCallback.MessageLevel.Error)
					{
						throw new DataProviderException(message);
					}
				}
			}
		}

		//
		// Emit error message
		public void Error(string message, params object[] parameters)
		{
			// Message is a composite format string, so literal braces in it must be doubled.
			EmitMessage(IMessageCallback.MessageLevel.Error, string.Format(message, parameters));
		}
		// Emit multiple error messages
		public void Error(List<string> messages)
		{
			if (messages != null)
			{
				if (reporter != null)
				{
					// report messages to external caller
					foreach (string message in messages)
					{
						// Each message goes to the reporter as a separate error.
						EmitMessage(IMessageCallback.MessageLevel.Error, message);
					}
				}
				else
				{
					// chain exceptions locally
					DataProviderException ex = null;
					// Builds the chain in order, so the last message is the outermost exception
					// and the first is the innermost. An empty list leaves ex null, and throwing
					// null raises NullReferenceException.
					foreach (string message in messages)
					{
						ex = new DataProviderException(message, ex);
					}
					throw ex;
				}
			}
		}
	}
}
