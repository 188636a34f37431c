using System;

namespace Torvodex.Common.Tools
{
    /// <summary>
    /// The dispose pattern in one place: a subclass frees its managed resources in
    /// DestroyManagedResources and its unmanaged ones in DestroyUnmanagedResources; both run once.
    /// </summary>
    public abstract class EasyDispose : IDisposable
    {
        private bool disposed;

        ~EasyDispose()
        {
            Dispose(false);
        }

        public bool IsDisposed
        {
            get { return disposed; }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            if (disposed)
                return;
            disposed = true;
            if (disposing)
                DestroyManagedResources();
            DestroyUnmanagedResources();
        }

        protected virtual void DestroyManagedResources()
        {
        }

        protected virtual void DestroyUnmanagedResources()
        {
        }
    }
}
