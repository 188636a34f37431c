/*
 * Holds a font description as plain fields that can be built from a System.Drawing.Font plus a
 * color, written to and read back from a binary stream, compared field by field, and turned back
 * into a Font. The BinaryReader constructor and ToBinaryWriter share one field order, so a value
 * written by one is read by the other, with the color carried as a 32-bit ARGB integer.
 */
using System;
using System.IO;
using System.Drawing;

namespace Agora.Athena.Formatting
{
    /// <summary>
    /// Encapsulates an Agora font
    /// </summary>
    public struct AthenaFont
    {

        #region fields

        public string FontName;
        public float  Size;
        public bool   IsBold;
        public bool   IsItalic;
        public bool   IsUnderlined;
        public bool   IsStrikeThrough;
        public Color  Color;

        #endregion

        #region ctor

        /// <summary>
        /// Reads the fields in exactly the order ToBinaryWriter writes them: the name as a
        /// length-prefixed string, the size, the four style flags as bold, italic, underlined and
        /// strikeout, then the color's ARGB integer. Changing the order or types on either side
        /// stops previously written data from reading back correctly.
        /// </summary>
        internal AthenaFont(BinaryReader br)
        {
            this.FontName        = br.ReadString();
            this.Size            = br.ReadSingle();
            this.IsBold          = br.ReadBoolean();
            this.IsItalic        = br.ReadBoolean();
            this.IsUnderlined    = br.ReadBoolean();
            this.IsStrikeThrough = br.ReadBoolean();
            // Rebuilding from ARGB gives an unnamed color, so a named color such as Color.Red
            // comes back with the same value but without its name.
            this.Color           = Color.FromArgb(br.ReadInt32());
        }

        /// <summary>
        /// Initializes a new instance of <see cref="AthenaFont"/>
        /// </summary>
        /// <param name="font">source font, does not copy color</param>
        public AthenaFont(Font font) : this(font, Color.Black) {}

        /// <summary>
        /// Initializes a new instance of <see cref="AthenaFont"/>
        /// </summary>
        /// <param name="font">source font</param>
        /// <param name="color">source color</param>
        public AthenaFont(Font font, Color color)
        {
            // Only the name, size and style flags are copied from the Font; the Font object itself
            // is not kept.
            this.FontName        = font.Name;
            this.Size            = font.Size;
            this.IsBold          = font.Bold;
            this.IsItalic        = font.Italic;
            this.IsStrikeThrough = font.Strikeout;
            this.IsUnderlined    = font.Underline;
            this.Color           = color;
        }

        #endregion

        #region Public Methods

        #region AthenaCell Marshalling

        /// <summary>
        /// Mirrors the BinaryReader constructor, so the two must stay in the same order.
        /// </summary>
        internal void ToBinaryWriter(BinaryWriter bw)
        {
            bw.Write(this.FontName);
            bw.Write(this.Size);
            bw.Write(this.IsBold);
            bw.Write(this.IsItalic);
            bw.Write(this.IsUnderlined);
            bw.Write(this.IsStrikeThrough);
            bw.Write(this.Color.ToArgb());
        }

        #endregion

        public override bool Equals(object obj)
        {
            // feel free to add new breaking points here for faster
            // checking on AthenaFonts from Collections
            // (such as in Cache validity checks)
            if( obj == null || obj.GetType() != typeof( AthenaFont ) )
                return false;

            // Colors are compared by ARGB value rather than by Color.Equals, so a named color and
            // its unnamed read-back copy count as equal.
            if( ((AthenaFont)obj).Color.ToArgb() != Color.ToArgb() )
                return false;

            if( !((AthenaFont)obj).FontName.Equals(FontName) ) 
                return false;

            // Size uses exact float equality, so 10f and 10.0001f are different fonts.
            if( !((AthenaFont)obj).Size.Equals(Size) )
                return false;

            if( !((AthenaFont)obj).IsBold.Equals(IsBold) ) 
                return false;

            if( !((AthenaFont)obj).IsItalic.Equals(IsItalic) ) 
                return false;
            
            if( !((AthenaFont)obj).IsUnderlined.Equals(IsUnderlined) ) 
                return false;

            if( !((AthenaFont)obj).IsStrikeThrough.Equals(IsStrikeThrough) ) 
                return false;

            return true;
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }

        /// <summary>
        /// Generates a System.Drawing.Font from this AthenaFont
        /// </summary>
        /// <returns>new System.Drawing.Font</returns>
        public Font ToFont()
        {
            // The color is not carried into the Font, so callers must apply Color themselves.
            FontStyle style = FontStyle.Regular;

            if( this.IsBold          ) style |= FontStyle.Bold;
            if( this.IsItalic        ) style |= FontStyle.Italic;
            if( this.IsUnderlined    ) style |= FontStyle.Underline;
            if( this.IsStrikeThrough ) style |= FontStyle.Strikeout;

            return new Font( this.FontName, this.Size, style );
        }
        
        public override string ToString()
        {
            // Flag letters appear in B, I, S, U order. For example, a bold italic black Arial at
            // size 10 gives "Arial@10 - BI -16777216".
            string style = this.IsBold ? "B" : "";
            style += this.IsItalic ? "I" : "";
            style += this.IsStrikeThrough ? "S" : "";
            style += this.IsUnderlined ? "U" : "";
            return this.FontName + "@" + this.Size + " - " + style + " " + this.Color.ToArgb();
        }

        #endregion
    }
}
