using System;
using System.Collections;
using System.Threading;
using LansaRio.Common.Util.Error;

namespace LansaRio.Common.Util.Threads
{
	/// <summary>
	/// The work a background activity does on the queue's thread.
	/// </summary>
	public delegate void Performer();

	/// <summary>
	/// Order in which queued activities run: higher first, equal ones in the order queued.
	/// </summary>
	public enum ActivityPriority
	{
		Low,
		Default,
		High
	}

	/// <summary>
	/// A failure of a background activity, raised on the thread that waits for it.
	/// </summary>
	public class BackgroundException : SSException
	{
		internal const string __SSRES__USER = "The background activity failed.";

		public BackgroundException(Exception cause) : base(cause) {}
	}

	/// <summary>
	/// A queue of background activities worked off by one background thread between Start and
	/// Stop.
	/// </summary>
	public class BackgroundActivityQueue
	{
		private readonly ArrayList[] _queues;
		private readonly object _syncRoot = new object();
		private Thread _thread;
		private bool _running;

		public BackgroundActivityQueue()
		{
			_queues = new ArrayList[Enum.GetValues(typeof(ActivityPriority)).Length];
			for (int i = 0; i < _queues.Length; i++)
			{
				_queues[i] = new ArrayList();
			}
		}

		public void Add(BackgroundActivity activity, ActivityPriority priority)
		{
			ArgumentHelper.CheckNotNull("activity", activity);
			lock (_syncRoot)
			{
				_queues[(int)priority].Add(activity);
				Monitor.PulseAll(_syncRoot);
			}
		}

		/// <summary>
		/// Takes an activity off the queue; false when it was not (or no longer) queued.
		/// </summary>
		public bool Remove(BackgroundActivity activity)
		{
			lock (_syncRoot)
			{
				foreach (ArrayList queue in _queues)
				{
					if (queue.Contains(activity))
					{
						queue.Remove(activity);
						return true;
					}
				}
				return false;
			}
		}

		public void Start()
		{
			lock (_syncRoot)
			{
				if (_running) return;
				_running = true;
				_thread = new Thread(new ThreadStart(Run));
				_thread.IsBackground = true;
				_thread.Name = "BackgroundActivityQueue";
				_thread.Start();
			}
		}

		/// <summary>
		/// Stops the thread after the activity it is running; queued activities stay queued.
		/// </summary>
		public void Stop()
		{
			Thread thread;
			lock (_syncRoot)
			{
				_running = false;
				thread = _thread;
				_thread = null;
				Monitor.PulseAll(_syncRoot);
			}
			if (thread != null && thread != Thread.CurrentThread)
			{
				thread.Join();
			}
		}

		private BackgroundActivity Next()
		{
			for (int i = _queues.Length - 1; i >= 0; i--)
			{
				if (_queues[i].Count > 0)
				{
					BackgroundActivity activity = (BackgroundActivity)_queues[i][0];
					_queues[i].RemoveAt(0);
					return activity;
				}
			}
			return null;
		}

		private void Run()
		{
			while (true)
			{
				BackgroundActivity activity;
				lock (_syncRoot)
				{
					activity = null;
					while (_running && (activity = Next()) == null)
					{
						Monitor.Wait(_syncRoot);
					}
					if (!_running) return;
				}
				activity.Perform();
			}
		}
	}
}
