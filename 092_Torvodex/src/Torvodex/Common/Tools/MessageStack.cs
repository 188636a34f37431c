/*
 * Collects messages in the order they are added, each with a severity. Every Add overload builds a
 * Message and passes it to AddInternal, which a derived class can override to catch each message.
 * Count, Messages and Clear lock the same list as AddInternal.
 */
using System;
using System.Collections.Generic;

namespace Torvodex.Common.Tools
{
	/// <summary>Severity of a message on a <see cref="MessageStack"/>.</summary>
	public enum MessageLevel
	{
		Information,
		Warning,
		Error
	}

	/// <summary>
	/// Messages collected while an operation runs (newest last), for the caller to show or log.
	/// </summary>
	public class MessageStack
	{
		public sealed class Message
		{
			public Message ( MessageLevel level, string text )
			{
				Level = level;
				Text = text;
			}

			public MessageLevel Level { get; private set; }
			public string Text { get; private set; }
		}

		private readonly List< Message > messages = new List< Message > ();

		public virtual void Add ( Exception e )
		{
			// Only the exception's Message text is kept, at Error level.
			AddInternal ( new Message ( MessageLevel.Error, e.Message ) );
		}

		public void Add ( string text )
		{
			AddInternal ( new Message ( MessageLevel.Error, text ) );
		}

		public void Add ( MessageLevel level, string text )
		{
			AddInternal ( new Message ( level, text ) );
		}

		protected virtual void AddInternal ( Message message )
		{
			lock ( messages )
				messages.Add ( message );
		}

		public int Count
		{
			get { lock ( messages ) return messages.Count; }
		}

		public Message[] Messages
		{
			// Returns a copy taken under the lock, so later adds or a Clear leave the returned
			// array unchanged.
			get { lock ( messages ) return messages.ToArray (); }
		}

		public void Clear ()
		{
			lock ( messages )
				messages.Clear ();
		}
	}
}
