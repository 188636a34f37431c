#region using

using System;
using System.Runtime.InteropServices;

#endregion


namespace Torvodex.Win32.Security.Win32Structs
{
    /// <summary>
    /// THis structure contains information about SID and attributes needed to manage tokens.
    /// </summary>
    internal struct SID_AND_ATTRIBUTES : IDisposable
    {
        public IntPtr Sid;
        public UInt32 Attributes;


        #region IDisposable Members

        /// <summary>
        /// Frees the SID memory the pointer refers to with FreeHGlobal; the struct
        /// copies by value, so every copy holds the same pointer and only one copy may be disposed.
        /// </summary>
        public void Dispose()
        {
            this.Dispose(true);
            // Has no effect for a struct, which has no finalizer; kept only to follow the dispose
            // pattern.
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// We must dispose the SID bytes because .NET does not do this.
        /// </summary>
        /// <param name="disposing">Value indicating disposal has been initiated by user code.</param>
        private void Dispose(bool disposing)
        {
            if (disposing)
            {
                Marshal.FreeHGlobal(this.Sid);
            }
        }

        #endregion


    }

    /// <summary>
    /// This structure contains information about owner SID.
    /// </summary>
    internal struct TOKEN_OWNER : IDisposable
    {
        public IntPtr Owner;


        #region IDisposable Members

        /// <summary>
        /// Same rule as SID_AND_ATTRIBUTES: Owner is released once per Dispose call, whichever copy
        /// makes it.
        /// </summary>
        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            if (disposing)
            {
                Marshal.FreeHGlobal(Owner);
            }
        }

        #endregion

    }

    /// <summary>
    /// This structure contains information about primary group SID.
    /// </summary>
    internal struct TOKEN_PRIMARY_GROUP : IDisposable
    {
        public IntPtr PrimaryGroup;


        #region IDisposable Members

        /// <summary>
        /// Same rule as SID_AND_ATTRIBUTES: PrimaryGroup is released once per Dispose call,
        /// whichever copy makes it.
        /// </summary>
        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            if (disposing)
            {
                Marshal.FreeHGlobal(PrimaryGroup);
            }
        }

        #endregion
    }

}
