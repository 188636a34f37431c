using System;
using System.Collections.Generic;
using Agora.Athena.Formatting;
using System.Drawing;

namespace Agora.Athena.Formatting
{
    /// <summary>
    /// Collection of AthenaFonts
    /// </summary>
    public class AthenaFonts
    {
        /// <summary>
        /// A font's position in this list is its index, as returned by Find. Removing or reordering
        /// fonts would change the index other data keeps.
        /// </summary>
        private List<AthenaFont> _fonts = new List<AthenaFont>();

        /// <summary>
        /// Create a new AthenaFonts object with the default font
        /// </summary>
        public AthenaFonts()
        {
            // Index 0 is always this default on a new collection; Clear or FromBinaryReader can
            // remove it.
            AthenaFont defaultAF = default(AthenaFont);
            defaultAF.FontName = "Arial";
            defaultAF.Color = Color.Black;
            defaultAF.IsBold = false;
            defaultAF.IsItalic = false;
            defaultAF.IsStrikeThrough = false;
            defaultAF.IsUnderlined = false;
            // The size is a float, and fonts are matched by equality, so sizes that differ
            // slightly count as separate fonts.
            defaultAF.Size = 9.75f;
            Add(defaultAF);
        }

        internal void ToBinaryWriter(System.IO.BinaryWriter bw)
        {
            // Writes a count followed by each font; FromBinaryReader reads the same layout.
            bw.Write(_fonts.Count);
            for (int i = 0; i < _fonts.Count; i++)
            {
                _fonts[i].ToBinaryWriter(bw);
            }
        }
        internal void FromBinaryReader(System.IO.BinaryReader br)
        {
            // Replaces the whole collection with the stream's contents, including the default
            // font. A count of 0 leaves the collection empty.
            _fonts.Clear();
            int ct = br.ReadInt32();
            for (int i = 0; i < ct; i++)
            {
                // Fonts are added directly without the duplicate check, so indices match the saved
                // order exactly.
                _fonts.Add(new AthenaFont(br));
            }
        }

        /// <summary>
        /// Add a font to the collection, if it's not already present
        /// </summary>
        /// <param name="font">Font to add</param>
        public void Add(AthenaFont font)
        {
            // Duplicates are detected with List.Contains, which uses AthenaFont's equality, so
            // equal fonts share one index.
            if (_fonts.Contains(font)) return;
            _fonts.Add(font);
        }
        /// <summary>
        /// Add a font to the collection if it's not already present,
        /// and return its index
        /// </summary>
        /// <param name="font">Font to add</param>
        public int Find(AthenaFont font)
        {
            // Adds the font when it is missing, so Find never returns -1. A new font goes at the
            // end, giving index Count - 1.
            Add(font);
            return _fonts.IndexOf(font);
        }

        /// <summary>
        /// Clear the font collection
        /// </summary>
        public void Clear()
        {
            _fonts.Clear();
        }
        /// <summary>
        /// Get the number of fonts in the collection
        /// </summary>
        public int Count
        {
            get { return _fonts.Count; }
        }
        /// <summary>
        /// Retrieve a font at a specified index
        /// </summary>
        /// <param name="index">0-based index of the font to return</param>
        public AthenaFont this[int index]
        {
            get { return _fonts[index]; }
        }
    }
}
