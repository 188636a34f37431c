using System;
using Torvodex.onVision.Application;

namespace Torvodex.onVision.Panes
{
    /// <summary>
    /// Ties the panes to the session while they live: it is made after the panes and disposed
    /// before them.
    /// </summary>
    internal sealed class SubSystemCallbacks : IDisposable
    {
        private OVSession session;

        public SubSystemCallbacks(OVSession session)
        {
            this.session = session;
        }

        public bool IsActive
        {
            get { return session != null; }
        }

        public void Dispose()
        {
            session = null;
        }
    }
}
