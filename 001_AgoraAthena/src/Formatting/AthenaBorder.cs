namespace Agora.Athena.Formatting
{
    /// <summary>
    /// A border being applied to a spreadsheet cell
    /// </summary>
    public struct AthenaBorder
    {
        /// <summary>
        /// Style of the border (solid, dotted, etc.)
        /// </summary>
        public AthenaBorderStyles Style;
        /// <summary>
        /// Width of the border
        /// </summary>
        public AthenaBorderWidths Width;
        /// <summary>
        /// Color of the border
        /// </summary>
        public System.Drawing.Color Color;

        /// <summary>
        /// Create a new AthenaBorder with the specified values
        /// </summary>
        /// <param name="Style">Style of the border (solid, dotted, etc.)</param>
        /// <param name="Width">Width of the border</param>
        /// <param name="Color">Color of the border</param>
        public AthenaBorder(AthenaBorderStyles Style, AthenaBorderWidths Width, System.Drawing.Color Color)
        {
            this.Style = Style;
            this.Width = Width;
            this.Color = Color;
        }

        internal AthenaBorder(System.IO.BinaryReader br)
        {
            // The read order and sizes, Int16, Int16, then Int32 ARGB, must match ToBinaryWriter.
            Style = (AthenaBorderStyles)br.ReadInt16();
            Width = (AthenaBorderWidths)br.ReadInt16();
            // Color comes back from its ARGB value only, so a named color is read back as an
            // unnamed color with the same ARGB.
            Color = System.Drawing.Color.FromArgb(br.ReadInt32());
        }

        internal void ToBinaryWriter(System.IO.BinaryWriter bw)
        {
            // Enums are narrowed to 16 bits, so enum values must fit in a short to survive a save
            // and read.
            bw.Write((short)Style);
            bw.Write((short)Width);
            bw.Write(Color.ToArgb());
        }
        
        /// <summary>
        /// Return the string contents of this border
        /// </summary>
        public override string ToString()
        {
            // The output contains the enum names and the Color's own text.
            return Style + "," + Width + "," + Color.ToString();
        }
    }
}
