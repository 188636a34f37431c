/*
 * Holds the drawing formats of a chart shape. Fill keeps an ordered list of interior layers and
 * passes its colour table on to each of them. Border keeps an enabled flag, a corner radius and a
 * width in points, and turns the width into pixels at the target DPI to build a pen painted with
 * its interior's brush. Glow is plain data: size, transparency and colour.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.Serialization;

using Torvodex.onVision.Forms.Chart.Interfaces.Formats;
using Torvodex.onVision.Forms.Chart.Interfaces.Interiors.InteriorDefinition;
using Torvodex.onVision.Forms.Chart.Interiors;
using Torvodex.onVision.Forms.Colors;

namespace Torvodex.onVision.Forms.Chart
{
    /// <summary>The fill layers of a shape, painted in list order.</summary>
    [Serializable, DataContract()]
    public class Fill : IFill
    {
        /// <summary>
        /// Only this list is written by the data contract, under the name "Interiors".
        /// </summary>
        [DataMember(Name = "Interiors")]
        private List<IInteriorDefinition> _interiors = new List<IInteriorDefinition>();

        /// <summary>
        /// This field carries no DataMember and is NonSerialized, so the colour table is not kept
        /// by either serializer and has to be assigned again through ColorTable.
        /// </summary>
        [NonSerialized]
        private IColorTable _colorTable = Colors.ColorTable.Empty;

        public List<IInteriorDefinition> Interiors
        {
            get { return _interiors; }
        }

        /// <summary>The table is handed to every layer.</summary>
        public IColorTable ColorTable
        {
            get { return _colorTable; }
            // Pushes the table to each layer in the list at the time of the call. Layers added to
            // Interiors afterwards do not get it until the setter runs again.
            set
            {
                _colorTable = value;
                foreach (IInteriorDefinition interior in _interiors)
                    interior.ColorTable = value;
            }
        }
    }

    /// <summary>The outline of a shape: width in points, corner radius in points, and its interior.</summary>
    [Serializable, DataContract()]
    public class Border : IBorder
    {
        /// <summary>
        /// A point is 1/72 inch.
        /// </summary>
        private const float PointDpi = 72.0f;

        [DataMember(Name = "Enabled")]
        private bool _enabled = true;

        [DataMember(Name = "Radius")]
        private int _radius;

        [DataMember(Name = "Width")]
        private float _width = 1f;

        /// <summary>
        /// By default the border is solid black against the empty colour table.
        /// </summary>
        [DataMember(Name = "Interior")]
        private IInteriorDefinition _interior = new SolidInterior(Colors.ColorTable.Empty, new ColorIndex(Color.Black));

        public bool Enabled
        {
            get { return _enabled; }
            set { _enabled = value; }
        }

        public int Radius
        {
            get { return _radius; }
            set { _radius = value; }
        }

        public float Width
        {
            get { return _width; }
            set { _width = value; }
        }

        public IInteriorDefinition Interior
        {
            get { return _interior; }
        }

        public float GetWidthInPixels(Graphics graphics)
        {
            // A 1.5 point border at 96 DPI gives 96 × 1.5 / 72 = 2 pixels. Only the horizontal DPI
            // is used.
            return graphics.DpiX * _width / PointDpi;
        }

        /// <summary>A pen of the border's width painted with its interior's brush over the given path.</summary>
        public Pen GetPen(Graphics graphics, GraphicsPath path)
        {
            // Creates a new Pen on each call, which the caller owns.
            return new Pen(_interior.GetBrush(path), GetWidthInPixels(graphics));
        }
    }

    /// <summary>The glow around a shape.</summary>
    [Serializable, DataContract()]
    public class Glow
    {
        [DataMember(Name = "Size")]
        private int _size;

        /// <summary>
        /// Serialized data uses the contract name as spelled here, independent of the field and
        /// property names.
        /// </summary>
        [DataMember(Name = "Trasparency")]
        private float _transparency;

        [DataMember(Name = "ColorIndex")]
        private ColorIndex _color = new ColorIndex(System.Drawing.Color.Yellow);

        public int Size
        {
            get { return _size; }
            set { _size = value; }
        }

        public float Transparency
        {
            get { return _transparency; }
            set { _transparency = value; }
        }

        public ColorIndex Color
        {
            get { return _color; }
            set { _color = value; }
        }
    }
}
