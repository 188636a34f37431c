using System;
using System.Collections.Generic;
using System.IO;

namespace Agora.Athena.Formatting
{
    /// <summary>
    /// Collection of unique string formats use in worksheet
    /// </summary>
    public class AthenaFormats
    {
        #region Declarations
        private List<string> _formats = new List<string>();
        #endregion Declarations

        #region Constructors
        /// <summary>
        /// Constructor
        /// </summary>
        public AthenaFormats()
        {
            this.Add("@");
        }
        #endregion Constructors

        #region Methods
        #region Internals
        internal void ToBinaryWriter(BinaryWriter bw)
        {
            bw.Write(_formats.Count);
            for (int i = 0; i < _formats.Count; i++)
            {
                bw.Write(_formats[i]);
            }
        }

        internal void FromBinaryReader(BinaryReader br)
        {
            int c = br.ReadInt32();
            _formats = new List<string>(c);
            for (int i = 0; i < c; i++)
            {
                _formats.Add(br.ReadString());
            }
        }
        #endregion Internals
        
        /// <summary>
        /// Adds a string format to collection. It is automatically added when find is called.
        /// </summary>
        /// <param name="format">string format</param>
        public void Add(string format)
        {
            if (format.Length == 0)
            {
                return;
            }
            if (_formats.Contains(format))
            {
                return;
            }
            _formats.Add(format);
        }

        /// <summary>
        /// Find string format in collection and automatically adds if not found.
        /// </summary>
        /// <param name="format">format to find</param>
        /// <returns>A format collection index</returns>
        public int Find(string format)
        {
            this.Add(format);
            return _formats.IndexOf(format);
        }
        
        internal void Clear()
        {
            _formats.Clear();
        }
        #endregion Methods

        #region Properties

        /// <summary>
        /// Returns number of formats in collection
        /// </summary>
        public int Count
        {
            get { return _formats.Count; }
        }

        /// <summary>
        /// Gets the format at supplied index; -1 returns the first format
        /// </summary>
        /// <param name="index">format's index</param>
        /// <returns>string format</returns>
        public string this[int index]
        {
            get
            {
                if (index == -1)
                {
                    return _formats[0];
                }
                return _formats[index];
            }
        }
        #endregion Properties

    }
}
