using System;
using System.Collections.Generic;
using System.IO;
using System.Drawing;

namespace Agora.Athena.Formatting
{
    public class AthenaStyles
    {
        #region Declarations
        private List<AthenaStyle> _styles = new List<AthenaStyle>();
        #endregion Declarations

        #region Constructors
        public AthenaStyles()
        {
            AthenaStyle s = new AthenaStyle();
            s.BackgroundColor = Color.White;
            s.FontIndex = 0;
            s.Hidden = false;
            s.HorizontalAlignment = AthenaAlignments.Auto;
            s.VerticalAlignment = AthenaAlignments.Near;
            s.Wrap = false;

            s.BorderBottom.Color = Color.LightGray;
            s.BorderBottom.Style = AthenaBorderStyles.Solid;
            s.BorderBottom.Width = AthenaBorderWidths.Thin;

            s.BorderRight.Color = Color.LightGray;
            s.BorderRight.Style = AthenaBorderStyles.Solid;
            s.BorderRight.Width = AthenaBorderWidths.Thin;

            s.IsMerged = false;
            s.MergedColumns = 0;
            s.MergedRows = 0;
            this.Add(s);
        }
        #endregion Constructors

        #region Methods
        #region Internals
        internal void ToBinaryWriter(BinaryWriter bw)
        {
            bw.Write(_styles.Count);
            for (int i = 0; i < _styles.Count; i++)
            {
                _styles[i].ToBinaryWriter(bw);
            }
        }

        internal void FromBinaryReader(BinaryReader br)
        {
            int c = br.ReadInt32();
            _styles.Clear();
            for (int i = 0; i < c; i++)
            {
                _styles.Add(new AthenaStyle(br));
            }
        }
        #endregion Internals

        /// <summary>
        /// Adds a style to collection. Automatically added when style is found.
        /// </summary>
        /// <param name="style">style to add</param>
        public void Add(AthenaStyle style)
        {
            if (_styles.Contains(style))
            {
                return;
            }
            _styles.Add(style);
        }

        /// <summary>
        /// Find style in collection and automatically adds if not found.
        /// </summary>
        /// <param name="style">style to find</param>
        /// <returns>A style collection index</returns>
        public int Find(AthenaStyle style)
        {
            this.Add(style);
            return _styles.IndexOf(style);
        }

        internal void Clear()
        {
            _styles.Clear();
        }
        #endregion Methods

        #region Properties

        /// <summary>
        /// Returns number of styles in collection
        /// </summary>
        public int Count
        {
            get { return _styles.Count; }
        }

        /// <summary>
        /// Gets or sets the style at supplied index
        /// </summary>
        /// <param name="index">style's index</param>
        /// <returns>style</returns>
        public AthenaStyle this[int index]
        {
            get { return _styles[index]; }
            set { _styles[index] = value; }
        }
        #endregion Properties

    }
}
