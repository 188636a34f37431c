/*
 * Gradient fill layers whose colours come from a colour table. The base class holds the colour
 * stops, angle, enabled flag and cutting, and can copy them from another gradient. ColorBlend
 * turns the stops into a System.Drawing blend whose positions start at 0 and end at 1, for
 * subclasses to use in GetBrush. The shadow subclass builds its brush from a shadow's colour,
 * transparency and blur. The colour table is not serialized, so it must be set again after loading
 * before colours resolve through it.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using System.Runtime.Serialization;

using Torvodex.onVision.Forms.Chart.Interfaces.Interiors;
using Torvodex.onVision.Forms.Chart.Interfaces.Interiors.InteriorDefinition;
using Torvodex.onVision.Forms.Colors;

namespace Torvodex.onVision.Forms.Chart.Interiors.InteriorDefinition.Gradient
{
    /// <summary>
    /// Base of the gradient fills: colour stops along an angle, resolved through the colour table.
    /// </summary>
    [Serializable, DataContract()]
    public abstract class GradientInterior : IGradientInterior
    {
        /// <summary>
        /// The stops are kept in the order they were added; ColorBlend sorts a copy and leaves this
        /// list unchanged.
        /// </summary>
        [DataMember(Name = "Colors")]
        private List<GradientColor> _colors = new List<GradientColor>();

        [DataMember(Name = "Angle")]
        private float _angle;

        [DataMember(Name = "Enabled")]
        private bool _enabled = true;

        /// <summary>
        /// A new gradient starts with its own UnCut instance as its cutting.
        /// </summary>
        [DataMember(Name = "Cutting")]
        private ICutting _cutting = new Cutting.UnCut();

        /// <summary>
        /// This is null after deserialization until ColorTable is set again; ColorIndex.GetColor
        /// then returns each stop's direct colour.
        /// </summary>
        [NonSerialized]
        private IColorTable _colorTable;

        protected GradientInterior(IColorTable colorTable)
        {
            _colorTable = colorTable;
        }

        /// <summary>Takes the stops, angle, state and cutting of another gradient.</summary>
        internal GradientInterior(IColorTable colorTable, IGradientInterior other)
        {
            _colorTable = colorTable;
            // A null source leaves the defaults: no stops, angle 0, enabled, uncut.
            if (other != null)
            {
                // The list is built anew from each stop passed through CLone, so adding or
                // removing stops on either gradient leaves the other's list alone.
                _colors = other.Colors.Select(c => c.CLone()).ToList();
                _angle = other.Angle;
                _enabled = other.Enabled;
                _cutting = other.Cutting.Clone();
            }
        }

        public IColorTable ColorTable
        {
            get { return _colorTable; }
            set { _colorTable = value; }
        }

        public List<GradientColor> Colors
        {
            get { return _colors; }
        }

        public float Angle
        {
            get { return _angle; }
            set { _angle = value; }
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

        public abstract Brush GetBrush(GraphicsPath shapePath);

        /// <summary>
        /// The pen draws with the subclass's brush for the same path; the graphics argument is not
        /// used here.
        /// </summary>
        public virtual Pen GetPen(Graphics graphics, GraphicsPath shapePath)
        {
            return new Pen(GetBrush(shapePath));
        }

        /// <summary>
        /// The stops sorted by position; the first and the last colour are stretched to 0 and 1,
        /// as a blend needs. A single stop gives a plain colour.
        /// </summary>
        protected ColorBlend ColorBlend()
        {
            // The copy is sorted with the stops' own ordering, so callers of Colors never see it
            // reordered.
            List<GradientColor> stops = new List<GradientColor>(_colors);
            stops.Sort();
            List<Color> colors = stops.Select(s => s.ColorIndex.GetColor(_colorTable)).ToList();
            List<float> positions = stops.Select(s => s.Position).ToList();
            // With no stops, a single transparent stop at 0 stands in, and the step below adds its
            // end at 1.
            if (colors.Count == 0)
            {
                colors.Add(Color.Transparent);
                positions.Add(0f);
            }
            // For stops red at 0.2 and blue at 0.7, the result is positions 0, 0.2, 0.7, 1 with
            // colours red, red, blue, blue.
            if (positions[0] > 0f)
            {
                colors.Insert(0, colors[0]);
                positions.Insert(0, 0f);
            }
            // Together with the step above, this always leaves at least two entries. For example,
            // a single stop at 0 becomes the same colour at 0 and at 1.
            if (positions[positions.Count - 1] < 1f || positions.Count == 1)
            {
                colors.Add(colors[colors.Count - 1]);
                positions.Add(1f);
            }
            return new ColorBlend(colors.Count) { Colors = colors.ToArray(), Positions = positions.ToArray() };
        }
    }

    /// <summary>
    /// The interior of a shadow: the shadow's colour, faded by its transparency and blurred
    /// towards the outline.
    /// </summary>
    [Serializable, DataContract()]
    public class ShadowGradientInterior : GradientInterior
    {
        [DataMember(Name = "Shadow")]
        private Shadow _shadow;

        public ShadowGradientInterior(IColorTable colorTable, Shadow shadow)
            : base(colorTable)
        {
            _shadow = shadow;
        }

        public override Brush GetBrush(GraphicsPath shapePath)
        {
            Color color = _shadow.Color.GetColor(ColorTable);
            // Transparency is clamped to 0..1 and inverted into alpha. For example, 0.25 gives
            // round(255 × 0.75) = round(191.25) = 191.
            int alpha = (int)Math.Round(255 * (1f - Math.Max(0f, Math.Min(1f, _shadow.Transparency))));
            Color inner = Color.FromArgb(alpha, color);
            RectangleF bounds = shapePath.GetBounds();
            // A shadow without blur, or a shape with empty bounds, gets a flat brush at that
            // alpha.
            if (_shadow.Blur <= 0 || bounds.IsEmpty)
                return new SolidBrush(inner);
            // The blur is the share of the shape, from its edge inwards, over which the colour fades.
            float blur = Math.Min(1f, _shadow.Blur / Math.Max(1f, Math.Min(bounds.Width, bounds.Height)));
            // Blend position 0 is the path's edge and 1 is its centre, and factor 0 is the
            // surround colour. For Blur 10 on bounds 100 by 40, blur is 10/40 = 0.25, so the
            // colour rises from fully transparent at the edge to the inner alpha a quarter of the
            // way in and stays flat from there to the centre.
            return new PathGradientBrush(shapePath)
            {
                CenterColor = inner,
                SurroundColors = new[] { Color.FromArgb(0, color) },
                Blend = new Blend { Factors = new[] { 0f, 1f, 1f }, Positions = new[] { 0f, blur, 1f } }
            };
        }
    }
}
