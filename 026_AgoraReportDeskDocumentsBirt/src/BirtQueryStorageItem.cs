/*
 * Holds one parameterised query text and, for each numbered placeholder ?1?, ?2?, … in it, the ID
 * of the parameter that fills it. Scalar parameters attach their IDs by 1-based position while the
 * design is parsed, and GetResolvedQueryBuffer later replaces the placeholders with those
 * parameters' values. It is stored as the text, a slot count and the slot IDs.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;

namespace Agora.ReportDesk.Documents.Birt
{
    public class BirtQueryStorageItem
    {
        string _queryBuffer;
        int[] _parameters;

        internal static BirtQueryStorageItem FromBinaryReader(BinaryReader br)
        {
            return new BirtQueryStorageItem(br);
        }

        /// <summary>
        /// Reads the text, an Int32 slot count and that many IDs, as written by ToBinaryWriter.
        /// </summary>
        private BirtQueryStorageItem(BinaryReader br)
        {
            _queryBuffer = br.ReadString();

            _parameters = new int[br.ReadInt32()];

            for(int z = 0; z < _parameters.Length; z++)
            {
                _parameters[z] = br.ReadInt32();
            }
        }

        /// <summary>
        /// Counts consecutive placeholders starting at ?1? and stops at the first missing number.
        /// Example: a text with ?1? and ?2? finds 1 and 2, fails on 3, and after the decrement gets
        /// 2 slots. A text with only ?1? and ?3? gets 1 slot, and a text with none gets 0. Slots
        /// hold 0 until attached.
        /// </summary>
        public BirtQueryStorageItem(string queryBuffer)
        {
            _queryBuffer = queryBuffer;

            int index = 1;

            while(_queryBuffer.IndexOf("?" + index + "?") != -1)
                index++;

            index--;

            _parameters = new int[index];
        }

        internal void ToBinaryWriter(BinaryWriter bw)
        {
            bw.Write(_queryBuffer);

            bw.Write(_parameters.Length);

            for(int z = 0; z < _parameters.Length; z++)
            {
                bw.Write(_parameters[z]);
            }
        }

        /// <summary> Get or set parameter at index </summary>
        public int this[int index]
        {
            get
            {
                return _parameters[index];
            }
            set
            {
                _parameters[index] = value;
            }
        }

        public int Count
        {
            get
            {
                return _parameters.Length;
            }
        }

        public string QueryBuffer
        {
            get
            {
                return _queryBuffer;
            }
        }

        /// <summary>
        /// index is the 1-based placeholder number; a value outside 1 to Count throws
        /// IndexOutOfRangeException.
        /// </summary>
        public void AttachParameter(int index, int id)
        {
            _parameters[index-1] = id;
        }

        /// <summary>
        /// Replaces every occurrence of each ?z? with the value stored for that slot's parameter
        /// ID, and appends a fixed marker after the value for placeholder number index. Example:
        /// text a=?1? b=?2? with slots 7 and 9, values 7 to X and 9 to Y, and index 2 gives a=X b=Y
        /// followed by the marker. A slot whose ID has no entry in values throws inside the try,
        /// and its placeholder is left as it was.
        /// </summary>
        public string GetResolvedQueryBuffer(Dictionary<int, string> values, int index)
        {
            StringBuilder rb = new StringBuilder(_queryBuffer);

            for(int z = 1; z <= _parameters.Length; z++)
            {
                try
                {
                    if(index == z)
                        rb.Replace("?" + z + "?", values[_parameters[z - 1]] + "|::|@PARAM|VAL|::|");
                    else
                        rb.Replace("?" + z + "?", values[_parameters[z - 1]]);
                }
                catch(Exception)
                {
                    //Unbekanntes Parameter Label
                }
            }

            return rb.ToString();
        }
    }
}
