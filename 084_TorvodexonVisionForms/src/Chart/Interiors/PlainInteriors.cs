/*
 * Two simple fill layers. EmptyInterior is always disabled, uncut and paints transparent whatever
 * is assigned to it. SolidInterior resolves one ColorIndex through its colour table into a fresh
 * brush or pen on every call.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.Serialization;

using Torvodex.onVision.Forms.Chart.Interfaces.Interiors;
using Torvodex.onVision.Forms.Chart.Interfaces.Interiors.InteriorDefinition;
using Torvodex.onVision.Forms.Colors;

namespace Torvodex.onVision.Forms.Chart.Interiors
{
    /// <summary>A fill layer that paints nothing.</summary>
    [Serializable, DataContract()]
    public class EmptyInterior : IInteriorDefinition
    {
        [NonSerialized]
        private IColorTable _colorTable;

        /// <summary>
        /// This always reads false and drops any assignment, so the layer cannot be switched on.
        /// </summary>
        public bool Enabled
        {
            get { return false; }
            set { }
        }

        public ICutting Cutting
        {
            // This always returns the shared UnCut cutting; assigned cuttings are discarded.
            get { return Interiors.Cutting.Cutting.UnCut; }
            set { }
        }

        public IColorTable ColorTable
        {
            get { return _colorTable; }
            set { _colorTable = value; }
        }

        public Brush GetBrush(GraphicsPath shapePath)
        {
            // A clone is returned so the caller can dispose it without disposing the shared system
            // brush.
            return (Brush)Brushes.Transparent.Clone();
        }

        public Pen GetPen(Graphics graphics, GraphicsPath shapePath)
        {
            return new Pen(Color.Transparent);
        }
    }

    /// <summary>A fill layer of one colour.</summary>
    [Serializable, DataContract()]
    public class SolidInterior : IInteriorDefinition
    {
        [DataMember(Name = "ColorIndex")]
        private ColorIndex _color;

        [DataMember(Name = "Enabled")]
        private bool _enabled = true;

        [DataMember(Name = "Cutting")]
        private ICutting _cutting = new Cutting.UnCut();

        /// <summary>
        /// This is null after deserialization until set again; the colour then falls back to the
        /// ColorIndex's direct colour.
        /// </summary>
        [NonSerialized]
        private IColorTable _colorTable;

        public SolidInterior(IColorTable colorTable, ColorIndex color)
        {
            _colorTable = colorTable;
            _color = color;
        }

        public ColorIndex Color
        {
            get { return _color; }
            set { _color = value; }
        }

        public bool Enabled
        {
            get { return _enabled; }
            set { _enabled = value; }
        }

        public ICutting Cutting
        {
            get { return _cutting; }
            set { _cutting = value; }
        }

        public IColorTable ColorTable
        {
            get { return _colorTable; }
            set { _colorTable = value; }
        }

        public Brush GetBrush(GraphicsPath shapePath)
        {
            // Each call makes a new brush that the caller owns and must dispose; a later change to
            // Color or ColorTable only affects brushes made afterwards.
            return new SolidBrush(_color.GetColor(_colorTable));
        }

        public Pen GetPen(Graphics graphics, GraphicsPath shapePath)
        {
            return new Pen(_color.GetColor(_colorTable));
        }
    }
}
