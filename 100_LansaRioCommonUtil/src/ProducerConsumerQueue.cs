/*
 * A first-in, first-out queue shared between threads, where Enqueue adds under a private lock and
 * pulses one waiting thread, and Dequeue blocks on the same lock while the queue is empty. A
 * waiting consumer that is interrupted gets null back, so null can also mean interruption.
 */
using System;
using System.Collections;
using System.Threading;

namespace LansaRio.Common.Util
{
	/// <summary>
	/// A Queue which support multiple thread access.
	/// </summary>
	public sealed class ProducerConsumerQueue
	{
		/// <summary>
		/// Gets the count of items in the queue.
		/// </summary>
		public int Count
		{
			get { return _queue.Count; }
		}

        public object Dequeue()
		{
			lock (_padLock)
			{
				// Loops rather than checking once, because after waking another consumer may
				// already have taken the item.
				while (_queue.Count == 0)
				{
                    if (WaitUntilInterrupted())
                    {
                        return null;
                    }
				}
				return _queue.Dequeue();
			}
		}

	    public void Enqueue(object queueItem)
		{
			lock (_padLock)
			{
                _queue.Enqueue(queueItem);
				Monitor.Pulse(_padLock);
			}
		}

		private bool WaitUntilInterrupted()
		{
			try
			{
				Monitor.Wait(_padLock);
			}
			catch (ThreadInterruptedException)
			{
                return true;
			}
		    return false;
		}

		private readonly object _padLock = new Object();

        private readonly Queue _queue = new Queue();
	}
}
