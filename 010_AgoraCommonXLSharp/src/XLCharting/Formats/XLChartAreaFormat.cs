/*
 * Describes how a chart area is filled: a pattern number, two flags, and a background and
 * foreground each kept both as a palette index and as a Color. The index and the Color are set
 * through separate internal setters.
 */
using System.Drawing;

namespace Agora.Common.XLSharp.XLCharting.Formats
{
    public class XLChartAreaFormat
    {
        private int _pattern;
        private bool _isInvertNeg;
        private bool _isAutoFormat;
        private int _backgroundIndex;
        private int _foregroundIndex;
        /// <summary>
        /// Both colours start black; nothing here keeps a Color in step with its index, so whoever
        /// fills the object must set both.
        /// </summary>
        private Color _background = Color.Black;
        private Color _foreground = Color.Black;

        /// <summary>
        /// Internal, so outside code only receives instances built within the assembly.
        /// </summary>
        internal XLChartAreaFormat()
        { 
        }

        public int BackgroundIndex
        {
            get { return _backgroundIndex; }
            internal set { _backgroundIndex = value; }
        }
        public int ForegroundIndex
        {
            get { return _foregroundIndex; }
            internal set { _foregroundIndex = value; }
        }
        public bool IsAutoFormat
        {
            get { return _isAutoFormat; }
            internal set { _isAutoFormat = value; }
        }
        public bool IsInvertNeg
        {
            get { return _isInvertNeg; }
            internal set { _isInvertNeg = value; }
        }
        public int Pattern
        {
            get { return _pattern; }
            internal set { _pattern = value; }
        }

        public Color Background
        {
            get { return _background; }
            internal set { _background = value; }
        }
        public Color Foreground
        {
            get { return _foreground; }
            internal set { _foreground = value; }
        }
    }
}
