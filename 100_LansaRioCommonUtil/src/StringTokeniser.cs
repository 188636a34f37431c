using System;
using System.Collections;
using System.Collections.Generic;

namespace LansaRio.Common.Util
{
	/// <summary>
	/// Splits a string into tokens at any of a set of delimiter characters (by default white
	/// space); empty tokens are skipped, and the delimiters may be returned as tokens too.
	/// NextToken hands out the tokens in turn; the IEnumerator members walk them on their own.
	/// </summary>
	public class StringTokeniser : IEnumerator
	{
		private const string DEFAULT_DELIMITERS = " \t\n\r\f";

		private readonly List<string> _tokens = new List<string>();
		private int _next = 0;
		private int _current = -1;

		public StringTokeniser(string text) : this(text, DEFAULT_DELIMITERS, false)
		{
		}

		public StringTokeniser(string text, string delimiters) : this(text, delimiters, false)
		{
		}

		public StringTokeniser(string text, string delimiters, bool returnDelimiters)
		{
			int start = 0;
			for (int i = 0; i < text.Length; i++)
			{
				if (delimiters.IndexOf(text[i]) >= 0)
				{
					if (i > start) _tokens.Add(text.Substring(start, i - start));
					if (returnDelimiters) _tokens.Add(text.Substring(i, 1));
					start = i + 1;
				}
			}
			if (text.Length > start) _tokens.Add(text.Substring(start));
		}

		/// <summary>The number of tokens.</summary>
		public int Count
		{
			get { return _tokens.Count; }
		}

		public bool HasMoreTokens()
		{
			return _next < _tokens.Count;
		}

		/// <summary>The next token; past the last one it throws ArgumentOutOfRangeException.</summary>
		public string NextToken()
		{
			return _tokens[_next++];
		}

		public bool MoveNext()
		{
			if (_current < _tokens.Count) _current++;
			return _current < _tokens.Count;
		}

		/// <summary>The token MoveNext moved to; outside the tokens it throws ArgumentOutOfRangeException.</summary>
		public object Current
		{
			get { return _tokens[_current]; }
		}

		public void Reset()
		{
			_current = -1;
		}
	}
}
