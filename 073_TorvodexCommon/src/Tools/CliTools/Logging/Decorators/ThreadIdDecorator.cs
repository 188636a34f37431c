/*
 * Prefixes a log message with the managed thread id right-aligned to two characters: thread 7
 * gives "[ 7] ", thread 12 gives "[12] ", and longer ids are not padded.
 */
using System.Threading;

namespace Torvodex.Common.Tools.CliTools.Logging.Decorators
{
    class ThreadIdDecorator : MessageDecorator
    {
        public override string Id
        {
            get { return "ThreadId"; }
        }

        public override Decoration Prepend()
        {
            var threadId = Thread.CurrentThread.ManagedThreadId.ToString().PadLeft(2);
            return new Decoration("[{0}] ", threadId);
        }
    }
}
