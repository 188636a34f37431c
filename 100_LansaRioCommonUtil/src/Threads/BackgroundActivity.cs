using System;
using System.Threading;

using LansaRio.Common.Util.Logging;

namespace LansaRio.Common.Util.Threads
{
	/// <summary>
	/// Represents an activity that a foreground activity can wait on (for example search processing).
	/// </summary>
	public class BackgroundActivity
	{
		/// <summary>
		/// Description of the status of an instance of a background activity.
		/// </summary>
		public enum Status
		{
			/// <summary>Activity created but not attached to the queue.</summary>
			Created,

			/// <summary>Activity has been attached to a work queue, but not being processed.</summary>
			Queued,

			/// <summary>Activity is being processed by the background thread.</summary> 
			Running,

			/// <summary>Processing has successfully completed.</summary>
			Completed,

			/// <summary>Processing has completed with an error. See last error for error.</summary>
			Failed,

			/// <summary>Foreground thread has timed out waiting for activity completion.</summary>
			TimedOut
		};

		/// <summary>
		/// Logger
		/// </summary>
		private static ISSLog log = new SSLog(typeof (BackgroundActivity));

		private BackgroundActivityQueue _queue;
		private Performer _singlePerformer = null;
		/// <summary>
		/// A manual reset event stays signalled once set. Nothing here resets it, so every later
		/// Complete returns at once and an instance is meant to run once.
		/// </summary>
		private ManualResetEvent _completeEvent = new ManualResetEvent(false);
		private Exception _backgroundException = null;
		private Status _activityStatus = Status.Created;
		private bool _timedOut = false;

		/// <summary>
		/// Creates an instance of a background activity. The performer is the object that will
		/// be called from the background thread. Perform is a delegate type that represents the
		/// required method signature.
		/// </summary>
		/// <param name="performer">the method to call from the background thread</param>
		public BackgroundActivity(Performer performer)
		{
			// A null performer is accepted here. Perform then throws NullReferenceException, which
			// is caught and recorded as a failure.
			_singlePerformer = performer;
		}

		/// <summary>
		/// 'Sets the queue on which to place this activity and add it to the queue.
		/// </summary>
		/// <param name="queue">the queue on which to place this activity.</param>
		/// <param name="priority">the priority of this activity.</param>
		public void Enqueue(BackgroundActivityQueue queue, ActivityPriority priority)
		{
			// The queue is kept so RemoveOrComplete can take the activity back off it.
			_queue = queue;
			queue.Add(this, priority);
			_activityStatus = BackgroundActivity.Status.Queued;
		}

		/// <summary>
		/// The actual work of the background thread. It runs in the background (Perform) and the parameterised method
		/// while the foreground (also maybe Perform) thread calls GetResult which presumably will return the results
		/// that Perform had generated during its task.
		/// </summary>
		/// <exception cref="Exception">any exceptions are caught and the foreground thread can retrieve this exception
		/// using LastException instance variable.</exception>
		public void Perform()
		{
			try
			{
				_activityStatus = Status.Running;
				// The performer runs on the queue's background thread. Any exception it throws is
				// caught below instead of reaching that thread.
				_singlePerformer();
				_activityStatus = Status.Completed;
			}
			catch (Exception e)
			{
				log.Error("Error caught from background thread", e);
				// we need to set this here or else if an exception happened, we would
				// loop forever in the calling thread
				_backgroundException = e;
				_activityStatus = Status.Failed;
			}
			finally
			{
				// this step must tell the foreground thread to continue any processing
				_completeEvent.Set();
			}
		}

		/// <summary>
		/// Wait indefinitely for the completion of this activity. If a background activity
		/// task encountered an exception (thrown within Perform), then the foreground thread
		/// should throw an exception of its own when it invokes this method.
		/// </summary>
		public void Complete()
		{
			Complete(-1);
		}

		/// <summary>
		/// Wait until no longer than timeout in milliseconds for this activity to complete. If a background activity
		/// task encountered an exception (thrown within Perform), then the foreground thread
		/// should throw an exception of its own when it invokes this method.
		/// </summary>
		/// <param name="timeout">wait no longer than timeout in milliseconds, or -1 to mean indefinitely</param>
		public void Complete(int timeout)
		{
			// A timeout of -1 waits forever. WaitOne returns false only when the timeout elapses
			// first.
			bool noTimeout = _completeEvent.WaitOne(timeout, false);
			if (!noTimeout)
			{
				// A timeout is only flagged. Complete still returns normally unless a failure is
				// already recorded.
				_timedOut = true;
			}

			// _backgroundException is never cleared, so every call on a failed activity throws
			// again. This happens even after a timeout if the failure came first.
			if (_backgroundException != null)
			{
				// The failure is raised on the waiting thread, with the original exception passed
				// in.
				throw new BackgroundException(_backgroundException);
			}
		}

		/// <summary>
		/// Used by Foreground thread to see if background thread is still on queue.
		/// If so, removes BA from queue and 'Completes' it, otherwise just completes it.
		/// Returns true if it did the work, false if it found work already done.
		/// </summary>
		/// <param name="timeout">Time in milliseconds to wait if already started.</param>
		/// <returns>true if it did the work, false if it found work already done.</returns>
		public bool RemoveOrComplete(int timeout)
		{
			bool wasStillOnQueue = false;

			// An activity never enqueued has no queue, so it falls through to waiting on Complete.
			if (_queue != null)
			{
				// If it is removed while still queued, Perform will never run and nothing is
				// waited on.
				wasStillOnQueue = _queue.Remove(this);
			}

			if (! wasStillOnQueue)
			{
				Complete(timeout);
			}
			// True means the method waited for the background run. For example, an activity
			// removed while still queued gives false.
			return ! wasStillOnQueue;
		}

		#region Properties

		/// <summary>
		/// Get/set the queue holding this activity.
		/// </summary>
		/// <value>Background activity queue.</value>
		public BackgroundActivityQueue Queue
		{
			get { return _queue; }
			set { _queue = value; }
		}

		/// <summary>
		/// Get the status of this activity.
		/// </summary>
		/// <value>Activity status.</value>
		public Status ActivityStatus
		{
			get { return _activityStatus; }
		}

		/// <summary>
		/// Return whether foreground thread timed out waiting for this activity.
		/// </summary>
		/// <value>Timed out flag.</value>
		public bool TimedOut
		{
			get { return _timedOut; }
		}

		#endregion
	}
}
