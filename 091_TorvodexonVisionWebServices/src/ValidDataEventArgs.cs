using System;

namespace Torvodex.onVision.WebServices
{
    /// <summary>
    /// OnValidData event args
    /// </summary>
    public class ValidDataEventArgs : EventArgs
    {
        /// <summary>
        /// Data counts as valid until a handler sets this to false.
        /// </summary>
        private bool m_bDataIsValid = true;

        /// <summary>
        /// Constructor
        /// </summary>
        public ValidDataEventArgs() { }

        /// <summary>
        /// Returns true if client data is valid
        /// </summary>
        /// <returns></returns>
        public bool DataIsValid
        {
            get { return m_bDataIsValid; }
            set { m_bDataIsValid = value; }
        }
    }
}
