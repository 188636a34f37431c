/*
 * Groups a shape's Fill, Border, Glow and Shadow with an InvertIfNegative flag into one
 * serializable format. The constructor creates a border, a fill and a hidden shadow but no glow,
 * so Glow stays null until it is set. The private ColorTable setter pushes one table into the
 * fill, the border's interior and the shadow, and Clone and Deserialize use it after the base
 * copy.
 */
using System.Runtime.Serialization;
using System.Reflection;

using Torvodex.Reporting.Common.ContractHelpers;

namespace Torvodex.onVision.Forms.Chart
{
    [System.Serializable, DataContract()]
    public class ShapeFormat : Torvodex.Reporting.Common.ContractHelpers.DataSerializable<ShapeFormat>
    {
        [DataMember(Name = "Fill")]
        Fill _fill;

        [DataMember(Name = "Border")]
        Border _border;

        [DataMember(Name = "Glow")]
        Glow _glow;

        [DataMember(Name = "Shadow")]
        Shadow _shadow;

        [DataMember(Name = "InvertIfNegative")]
        bool _invertIfNegative;

        public ShapeFormat()
            : base(Assembly.GetExecutingAssembly())
        {
            _border = new Border();
            _fill = new Fill();
            _shadow = new Shadow();
            _shadow.Show = false;
        }

        private Torvodex.onVision.Forms.Colors.IColorTable ColorTable
        {
            // Fill, Border and Shadow must all be non-null here or a NullReferenceException
            // follows; the glow receives no table.
            set
            {
                _fill.ColorTable = value;
                _border.Interior.ColorTable = value;
                _shadow.ColorTable = value;
            }
        }

        public bool InvertIfNegative
        {
            get
            {
                return _invertIfNegative;
            }
            set
            {
                _invertIfNegative = value;
            }
        }

        public Fill Fill
        {
            get
            {
                return _fill;
            }
            set
            {
                _fill = value;
            }
        }

        public Border Border
        {
            get
            {
                return _border;
            }
            set
            {
                _border = value;
            }
        }

        public Glow Glow
        {
            get
            {
                return _glow;
            }
            set
            {
                _glow = value;
            }
        }

        public Shadow Shadow
        {
            get
            {
                return _shadow;
            }
            set
            {
                _shadow = value;
            }
        }

        public override ShapeFormat Clone()
        {
            ShapeFormat shapeFormat = base.Clone();
            // The copy takes the table currently held by this format's fill.
            shapeFormat.ColorTable = _fill.ColorTable;
            return shapeFormat;
        }

        public static ShapeFormat Deserialize(string definition, Torvodex.onVision.Forms.Colors.IColorTable table)
        {
            ShapeFormat shapeFormat = DataSerializable<ShapeFormat>.Deserialize(definition);
            // Applies table to the fill, border interior and shadow of the deserialized result.
            shapeFormat.ColorTable = table;
            return shapeFormat;
        }
    }
}
