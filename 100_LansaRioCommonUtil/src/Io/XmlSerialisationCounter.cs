/*
 * Keeps a count, per thread, of open XmlSerialisationCounter instances in a named thread data
 * slot. Creating an instance adds one and Dispose takes one away. When the count goes back to
 * zero, XmlSerialisationHelper's thread-local dictionary is cleared. Nested using blocks therefore
 * share that dictionary until the outermost block ends. Each instance must be disposed once, on
 * the thread that created it.
 */
using System;
using System.Threading;

namespace LansaRio.Common.Util.Io
{
    public class XmlSerialisationCounter : IDisposable
    {
        private const string STACK_COUNTER_DATA_STORE_SLOT_NAME = "XmlSerialisationThreadLocalStorageStack.Counter";

        public XmlSerialisationCounter()
        {
            IncrementStackCounter();
        }

        public void Dispose()
        {
            DecrementStackCounter();
        }

        private void DecrementStackCounter()
        {
            SetThreadLocalStackCounter(GetThreadLocalStackCounter() - 1);
        }

        private void IncrementStackCounter()
        {
            SetThreadLocalStackCounter(GetThreadLocalStackCounter() + 1);
        }

        private int GetThreadLocalStackCounter()
        {
            LocalDataStoreSlot slot = Thread.GetNamedDataSlot(STACK_COUNTER_DATA_STORE_SLOT_NAME);
            Object obj = Thread.GetData(slot);
            // A slot that was never set reads as null, which counts as zero.
            return (obj == null) ? 0 : (int)obj;
        }

        private void SetThreadLocalStackCounter(int counter)
        {
            // More Dispose calls than constructions would push the count below zero. That throws,
            // and the stored count stays as it was.
            if (counter < 0)
            {
                throw new ArgumentException("Thread-local storage stack counter must be zero or greater, but was " + counter);
            }
            LocalDataStoreSlot slot = Thread.GetNamedDataSlot(STACK_COUNTER_DATA_STORE_SLOT_NAME);
            Thread.SetData(slot, counter);
            if (counter == 0)
            {
                XmlSerialisationHelper.ClearThreadLocalDictionary();
            }
        }
    }
}
