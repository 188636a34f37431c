using System;

namespace Torvodex.Common.Controls
{
	/// <summary>The message boxes of an application: errors shown to its user.</summary>
	public interface IMessages
	{
		void Error(string text);
		void Error(string text, Exception e);
		void Error(Exception e);
		void Error(string format, params object[] args);
		void Warning(Exception e);
		void Warning(string format, params object[] args);
		void Information(string format, params object[] args);
		QuestionResult Question(string format, params object[] args);
	}

	/// <summary>The answer to a question box.</summary>
	public enum QuestionResult
	{
		None,
		Yes,
		No,
		Cancel
	}
}
