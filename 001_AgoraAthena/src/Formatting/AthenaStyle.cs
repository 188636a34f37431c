using System;
using System.Text;
using System.Drawing;
using System.IO;

namespace Agora.Athena.Formatting
{
    /// <summary>
    /// Data structure for storing the formatting of a cell.
    /// </summary>
    public struct AthenaStyle
    {
        /// <summary>
        /// The index to the workbooks font list containing the font associate to the cell using this style.
        /// </summary>
        public Int32 FontIndex;
        /// <summary>
        /// The values describing the horizontal alignment of the cell.
        /// </summary>
        public AthenaAlignments HorizontalAlignment;
        /// <summary>
        /// The values describing the vertical alignment of the cell.
        /// </summary>
        public AthenaAlignments VerticalAlignment;
        /// <summary>
        /// Whether this cell is to be hidden from user.
        /// </summary>
        public Boolean Hidden;
        /// <summary>
        /// Whether this cell is locked for editing by user.
        /// </summary>
        public Boolean Locked;
        /// <summary>
        /// Whether this cell wraps text to fit all within the cell.
        /// </summary>
        public Boolean Wrap;
        /// <summary>
        /// How many levels to indent the cell from the left.
        /// </summary>
        public Int32 Indentation;
        /// <summary>
        /// The color of the background of the cell.
        /// </summary>
        public Color BackgroundColor;
        /// <summary>
        /// The border operation to the right of the cell.
        /// </summary>
        public AthenaBorder BorderRight;
        /// <summary>
        /// The border operation to the bottom of the cell.
        /// </summary>
        public AthenaBorder BorderBottom;

        /// <summary>
        /// Whether to combine cells.
        /// </summary>
        public Boolean IsMerged;
        /// <summary>
        /// The number of extra rows to combine into one cell.
        /// </summary>
        public Int32 MergedRows;
        /// <summary>
        /// The number of extra columns to combine into one cell.
        /// </summary>
        public Int32 MergedColumns;

        /// <summary>
        /// Reads fields in exactly the order ToBinaryWriter writes them, with the same widths. Any
        /// field added, removed or reordered must change both methods together, or every later
        /// value is read from the wrong bytes.
        /// </summary>
        internal AthenaStyle(BinaryReader br)
        {
            FontIndex = br.ReadInt32();
            // Alignments are stored as two-byte values, so an alignment value must fit in Int16 to
            // survive a save and load.
            HorizontalAlignment = (AthenaAlignments)br.ReadInt16();
            VerticalAlignment = (AthenaAlignments)br.ReadInt16();
            Hidden = br.ReadBoolean();
            Locked = br.ReadBoolean();
            Wrap = br.ReadBoolean();
            Indentation = br.ReadInt32();
            // The colour is kept only as its 32-bit ARGB value, so a named colour comes back as an
            // unnamed one with the same ARGB.
            BackgroundColor = Color.FromArgb(br.ReadInt32());
            // Each border reads its own bytes from the shared stream. Right must come before
            // bottom, matching the write order.
            BorderRight = new AthenaBorder(br);
            BorderBottom = new AthenaBorder(br);
            IsMerged = br.ReadBoolean();
            MergedRows = br.ReadInt32();
            MergedColumns = br.ReadInt32();
        }

        /// <summary>
        /// Writes the layout that the BinaryReader constructor expects.
        /// </summary>
        internal void ToBinaryWriter(BinaryWriter bw)
        {
            bw.Write(FontIndex);
            bw.Write((Int16)HorizontalAlignment);
            bw.Write((Int16)VerticalAlignment);
            bw.Write(Hidden);
            bw.Write(Locked);
            bw.Write(Wrap);
            bw.Write(Indentation);
            // Only the ARGB value is written, so the colour's name is not saved.
            bw.Write(BackgroundColor.ToArgb());
            BorderRight.ToBinaryWriter(bw);
            BorderBottom.ToBinaryWriter(bw);
            bw.Write(IsMerged);
            bw.Write(MergedRows);
            bw.Write(MergedColumns);
        }

        /// <summary>
        /// Returns a string describing this instance of style.
        /// </summary>
        /// <returns>A string describing this data structure.</returns>
        public override string ToString()
        {
            // Only font, alignments and background colour are listed. Two styles that differ in
            // flags, borders or merging can give the same text.
            StringBuilder b = new StringBuilder();
            b.Append("Font Index=" + FontIndex);
            b.Append(",Hor Align=" + HorizontalAlignment);
            b.Append(",Ver Align=" + VerticalAlignment);
            b.Append(",Background Color=" + BackgroundColor.ToArgb());
            return b.ToString();
        }

        /// <summary>
        /// Determines equality of the current object with the specified object.
        /// </summary>
        /// <param name="obj">The obj to compare with this instance.</param>
        /// <returns>True if this instance is equal to obj, false otherwise.</returns>
        /// <exception cref="System.NullReferenceException">When obj is null.</exception>
        public override bool Equals(Object obj)
        {
            // Matches only a boxed AthenaStyle of this exact type. Any other type returns false.
            if (obj.GetType() != typeof(AthenaStyle))
            {
                return false;
            }
            // Colours are compared by ARGB value, so a named colour equals an unnamed colour with
            // the same ARGB.
            Color bc = ((AthenaStyle)obj).BackgroundColor;
            if (bc.ToArgb() != BackgroundColor.ToArgb())
            {
                return false;
            }
            AthenaBorder bb = ((AthenaStyle)obj).BorderBottom;

            if (!bb.Equals(BorderBottom))
            {
                return false;
            }
            AthenaBorder br = ((AthenaStyle)obj).BorderRight;

            if (!br.Equals(BorderRight))
            {
                return false;
            }
            if (((AthenaStyle)obj).FontIndex != FontIndex)
            {
                return false;
            }
            if (((AthenaStyle)obj).Hidden != Hidden)
            {
                return false;
            }
            if (((AthenaStyle)obj).HorizontalAlignment != HorizontalAlignment)
            {
                return false;
            }
            if (((AthenaStyle)obj).Indentation != Indentation)
            {
                return false;
            }
            if (((AthenaStyle)obj).Locked != Locked)
            {
                return false;
            }
            if (((AthenaStyle)obj).VerticalAlignment != VerticalAlignment)
            {
                return false;
            }
            if (((AthenaStyle)obj).Wrap != Wrap)
            {
                return false;
            }
            if (((AthenaStyle)obj).IsMerged != IsMerged)
            {
                return false;
            }
            if (((AthenaStyle)obj).MergedColumns != MergedColumns)
            {
                return false;
            }
            if (((AthenaStyle)obj).MergedRows != MergedRows)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Returns the hash code for this instance.
        /// </summary>
        /// <returns>The hash code.</returns>
        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
