using System;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Messaging;

using LansaRio.Common.Util.Error;
using LansaRio.Common.Util.Logging;

namespace LansaRio.Common.Util
{
	/// <summary>
	/// This class provides helper methods for handling events.
	///
	/// Though the original C# specification stated that there was no equivalent of the VB raiseEvent, it was wrong - take a look in the references below.
	/// References: http://msdn.microsoft.com/en-au/library/45fzha2t.aspx
	/// http://www.codeproject.com/KB/cs/EventHandlerWithErrorHandling.aspx
	/// </summary>
	public class EventsHelper
	{
		private static readonly ISSLog log = new SSLog(typeof (EventsHelper));

		/// <summary>
		/// This method fires - or invokes - the supplied delegate, wrapping the invocation in a try-catch block, so if an event handler throws
		/// an exception, then event processing will continue on the these nob-dodgy handlers.
		///
		/// Note: the events are invoked in the same thread, so if you need them executed in the background, do it in your handler.
		/// </summary>
		/// <param name="theEvent">Event (or any other) delegate to fire. Any arguments are supplied through parameters</param>
		/// <param name="args"> arguments required by the delegate you are firing</param>
		public static void Fire(Delegate theEvent, params object[] args)
		{
			// A null delegate means no subscribers. Returning quietly lets callers pass an event
			// field without checking it first.
			if (theEvent == null)
			{
				return;
			}

			// Each subscriber is invoked separately. A plain invoke of the multicast delegate
			// would stop at the first handler that throws.
			Delegate[] delArray = theEvent.GetInvocationList();

			//fire each event.
			foreach (Delegate del in delArray)
			{
				try
				{
					// The arguments must match the delegate's parameters. A mismatch throws here
					// and is caught like a handler failure. Handler exceptions arrive wrapped in
					// TargetInvocationException.
					del.DynamicInvoke(args);
				}
				catch (Exception e)
				{
					log.Warn("Exception caught in Event handler!", e);
					// A modal dialog is shown for every failing handler. Fire blocks until the
					// user closes it, so it needs a thread that can show Windows Forms UI.
					var errorPrompt = new InternalUtilErrorDisplayForm(e);
					errorPrompt.ShowDialog();
					errorPrompt.Dispose();
				}
			}
		}

		/// <summary>
		/// This method fires - or invokes - the supplied delegate, wrapping the invocation in a try-catch block for each separate invocation, so if an
		/// event handler throws an exception, then event processing will continue on the these nob-dodgy handlers.
		///
		/// This differs from Fire - each event is invoked asynchronously. Use this method at your peril..
		/// </summary>
		/// <param name="del">Delegate which you want to fire. Any arguments are supplied through an array params parameter</param>
		/// <param name="args">Arguments to pass to the delegate you are firing</param>
		[Obsolete("Use this method at your peril, and think carefully about Exception handling", false)]
		public static void FireAsync(Delegate del, params object[] args)
		{
			if (del == null)
			{
				return;
			}

			Delegate[] delArray = del.GetInvocationList();

			//fire each event.
			AsyncFire asyncFire;
			foreach (Delegate d in delArray)
			{
				asyncFire = InvokeDelegate;
				// Each handler starts on a thread-pool thread and no EndInvoke follows. The caller
				// never sees a handler's exception, and handlers may run in any order.
				asyncFire.BeginInvoke(d, args, null, null);
			}
		}

		#region OneWay DynamicInvoke

		//This class is a one way delegate, and
		//SHOULD be disposed.  Though we try a using
		//clause, we don't know what it is a one way
		//shutdown call, so testing tends to finish
		//before the destructor is called.
		delegate void AsyncFire(Delegate del, object[] args);

		/// <summary>
		/// This method is a private method solely for the purpose of invoking
		/// an event handler in the background (thus OneWay).
		/// </summary>
		[OneWay]
		static void InvokeDelegate(Delegate del, object[] args)
		{
			del.DynamicInvoke(args);
		}

		#endregion
	}
}
