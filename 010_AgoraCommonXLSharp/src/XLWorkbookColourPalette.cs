/*
 * Lazily builds a map from integer colour indexes to System.Drawing colours the first time the
 * enumerator, Count or the indexer is used. Seven fixed entries are added, and indexes 9 to 64
 * come either from a built-in table or, if SetPaletteData was called before that first read, from
 * the raw byte array, which is then released. Loading runs once per instance, so palette data
 * supplied after the first read is never applied.
 */
using System.Collections.Generic;
using System.Drawing;

using Agora.Common.XLSharp.Helpers;
namespace Agora.Common.XLSharp
{
    public class XLWorkbookColourPalette
    {
        /// <summary>
        /// Set only at the end of InitalizePalette, after every entry has been loaded; all three
        /// readers check it before touching _colours.
        /// </summary>
        private bool _initalized = false;
        /// <summary>
        /// Keyed by colour index; keys absent here make the indexer return white rather than throw.
        /// </summary>
        private Dictionary<int, Color> _colours = new Dictionary<int, Color>();
        /// <summary>
        /// Raw palette bytes from SetPaletteData; null selects the built-in table, and it is set
        /// back to null once parsed.
        /// </summary>
        private byte[] _data = null;

        internal XLWorkbookColourPalette()
        {
        }

        /// <summary>
        /// Fills _colours once: fixed entries first, then indexes 9 upward from either the built-in
        /// table or _data.
        /// </summary>
        private void InitalizePalette()
        {
            if (_initalized) return;
            // Add throws on an existing key, so this block relies on the guard above to run only
            // once per instance.
            _colours.Add(0, Color.FromArgb(255, 255, 255));
            _colours.Add(32768, Color.FromArgb(0, 0, 0));
            _colours.Add(32750, Color.FromArgb(0, 0, 0));
            _colours.Add(192, Color.FromArgb(211, 211, 211));
            _colours.Add(64, Color.FromArgb(255, 255, 255));
            _colours.Add(65, Color.FromArgb(0, 0, 0));
            _colours.Add(80, Color.FromArgb(255, 255, 225));

            if (_data == null)
            {
                // Indexer assignment overwrites existing keys, so entry 64 added above as white
                // becomes (51, 51, 51) here.
                _colours[9] = Color.FromArgb(0, 0, 0);
                _colours[10] = Color.FromArgb(255, 255, 255);
                _colours[11] = Color.FromArgb(255, 0, 0);
                _colours[12] = Color.FromArgb(0, 255, 0);
                _colours[13] = Color.FromArgb(0, 0, 255);
                _colours[14] = Color.FromArgb(255, 255, 0);
                _colours[15] = Color.FromArgb(255, 0, 255);
                _colours[16] = Color.FromArgb(0, 255, 255);
                _colours[17] = Color.FromArgb(128, 0, 0);
                _colours[18] = Color.FromArgb(0, 128, 0);
                _colours[19] = Color.FromArgb(0, 0, 128);
                _colours[20] = Color.FromArgb(128, 128, 0);
                _colours[21] = Color.FromArgb(128, 0, 128);
                _colours[22] = Color.FromArgb(0, 128, 128);
                _colours[23] = Color.FromArgb(192, 192, 192);
                _colours[24] = Color.FromArgb(128, 128, 128);
                _colours[25] = Color.FromArgb(153, 153, 255);
                _colours[26] = Color.FromArgb(153, 51, 102);
                _colours[27] = Color.FromArgb(255, 255, 204);
                _colours[28] = Color.FromArgb(204, 255, 255);
                _colours[29] = Color.FromArgb(102, 0, 102);
                _colours[30] = Color.FromArgb(255, 128, 128);
                _colours[31] = Color.FromArgb(0, 102, 204);
                _colours[32] = Color.FromArgb(204, 204, 255);
                _colours[33] = Color.FromArgb(0, 0, 128);
                _colours[34] = Color.FromArgb(255, 0, 255);
                _colours[35] = Color.FromArgb(255, 255, 0);
                _colours[36] = Color.FromArgb(0, 255, 255);
                _colours[37] = Color.FromArgb(128, 0, 128);
                _colours[38] = Color.FromArgb(128, 0, 0);
                _colours[39] = Color.FromArgb(0, 128, 128);
                _colours[40] = Color.FromArgb(0, 0, 255);
                _colours[41] = Color.FromArgb(0, 204, 255);
                _colours[42] = Color.FromArgb(204, 255, 255);
                _colours[43] = Color.FromArgb(204, 255, 204);
                _colours[44] = Color.FromArgb(255, 255, 153);
                _colours[45] = Color.FromArgb(153, 204, 255);
                _colours[46] = Color.FromArgb(255, 153, 204);
                _colours[47] = Color.FromArgb(204, 153, 255);
                _colours[48] = Color.FromArgb(255, 204, 153);
                _colours[49] = Color.FromArgb(51, 102, 255);
                _colours[50] = Color.FromArgb(51, 204, 204);
                _colours[51] = Color.FromArgb(153, 204, 0);
                _colours[52] = Color.FromArgb(255, 204, 0);
                _colours[53] = Color.FromArgb(255, 153, 0);
                _colours[54] = Color.FromArgb(255, 102, 0);
                _colours[55] = Color.FromArgb(102, 102, 153);
                _colours[56] = Color.FromArgb(150, 150, 150);
                _colours[57] = Color.FromArgb(0, 51, 102);
                _colours[58] = Color.FromArgb(51, 153, 102);
                _colours[59] = Color.FromArgb(0, 51, 0);
                _colours[60] = Color.FromArgb(51, 51, 0);
                _colours[61] = Color.FromArgb(153, 51, 0);
                _colours[62] = Color.FromArgb(153, 51, 102);
                _colours[63] = Color.FromArgb(51, 51, 153);
                _colours[64] = Color.FromArgb(51, 51, 51);
            }
            else
            {
                // Use the values from the file...
                int entries = IntegerHelper.getInt2(_data);
                int red, green, blue;
                int colour = 9;
                // Each palette entry takes four bytes after a two-byte header; only the first
                // three bytes (red, green, blue) are read. Entry 0 reads bytes 2, 3, 4 into index
                // 9, and entry 1 reads bytes 6, 7, 8 into index 10. If entries claims more than
                // the array holds, the indexing throws IndexOutOfRangeException.
                for (int i = 0; i < entries; i++)
                {
                    red = IntegerHelper.getInt(_data[(i * 4) + 2], 0);
                    green = IntegerHelper.getInt(_data[(i * 4) + 3], 0);
                    blue = IntegerHelper.getInt(_data[(i * 4) + 4], 0);
                    _colours[colour] = Color.FromArgb(red, green, blue);
                    colour++;
                }
                // Drops the buffer once parsed so its bytes are not kept alive alongside the
                // colours.
                _data = null;
            }

            _initalized = true;
        }

        /// <summary>
        /// Only stores the array; it is parsed on the next first read, so call this before any
        /// enumeration, Count or indexer access.
        /// </summary>
        public void SetPaletteData(byte[] data)
        {
            _data = data;
        }

        /// <summary>
        /// Returning the dictionary's enumerator lets callers foreach over KeyValuePair&lt;int,
        /// Color&gt; entries, triggering the load first.
        /// </summary>
        public Dictionary<int, Color>.Enumerator GetEnumerator()
        {
            if (!_initalized) InitalizePalette();
            return _colours.GetEnumerator();
        }

        /// <summary>
        /// With the built-in table this is 62: seven fixed keys plus the 56 indexes 9 to 64, less
        /// the shared key 64.
        /// </summary>
        public int Count { get { if (!_initalized) InitalizePalette(); return _colours.Count; } }
        public Color this[int index]
        {
            get
            {
                if (!_initalized) InitalizePalette();
                if (!_initalized) return Color.Black;
                // Unknown indexes, such as 5 or 100 with the built-in table, fall back to white.
                return (_colours.ContainsKey(index)) ? _colours[index] : Color.White;
            }
        }
    }
}
