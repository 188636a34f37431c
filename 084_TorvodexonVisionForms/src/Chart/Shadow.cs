/*
 * Holds the serializable settings of a chart shadow: visibility, blur, angle, distance,
 * transparency and a color index, defaulting to blur 16, angle 305, distance 8, shown and black.
 * Its interior is a ShadowGradientInterior built around this shadow, and the ColorTable property
 * reads and writes that interior's table. Clone and Deserialize assign the color table after the
 * base copy, so the result uses the source's table or the caller's.
 */
using System.Drawing;
using System.Runtime.Serialization;

using Torvodex.onVision.Forms.Chart.Interfaces;
using Torvodex.onVision.Forms.Chart.Interfaces.Interiors.InteriorDefinition;
using Torvodex.onVision.Forms.Chart.Interiors.InteriorDefinition.Gradient;

using Torvodex.Reporting.Common.ContractHelpers;

using Torvodex.onVision.Forms.Colors;
using System.Reflection;

namespace Torvodex.onVision.Forms.Chart
{
	[DataContract()]
	public class Shadow : DataSerializable<Shadow>, IShadow
	{
		public Shadow() : base(Assembly.GetExecutingAssembly())
		{
			// Starts with the empty color table; Clone, Deserialize or the caller replace it
			// through ColorTable.
			_interior = new ShadowGradientInterior(Torvodex.onVision.Forms.Colors.ColorTable.Empty, this);
		}

        public IColorTable ColorTable
        {
            get
            {
                return _interior.ColorTable;
            }
            set
            {
                _interior.ColorTable = value;
            }
        }

       
        /// <summary>
        /// Only a getter is exposed, so the interior comes from the constructor or from
        /// deserialization.
        /// </summary>
        [DataMember(Name = "Interior")]
        private IInteriorDefinition _interior;
        public IInteriorDefinition Interior
        {
            get { return _interior; }
        }

        /// <summary>
        /// DataMember names are the serialized keys and must stay exactly as written for stored
        /// definitions to load this value.
        /// </summary>
        [DataMember(Name = "Trasparency")]
        float _transparency;

        [DataMember(Name = "Blur")]
        int _blur = 16;

        [DataMember(Name = "Angle")]
        int _angle = 305;

        [DataMember(Name = "Distance")]
        int _distance = 8;

        [DataMember(Name = "Show")]
        bool _show = true;

        [DataMember(Name = "ColorIndex")]
        ColorIndex _color = new ColorIndex(System.Drawing.Color.Black);

        public int Blur
        {
            get
            {
                return _blur;
            }
            set
            {
                _blur = value;
            }
        }

        public int Angle
        {
            get
            {
                return _angle;
            }
            set
            {
                _angle = value;
            }
        }

        public int Distance
        {
            get
            {
                return _distance;
            }
            set
            {
                _distance = value;
            }
        }

        public bool Show
        {
            get
            {
                return _show;
            }
            set
            {
                _show = value;
            }
        }

        public float Transparency
        {
            get
            {
                return _transparency;
            }
            set
            {
                _transparency = value;
            }
        }

        public ColorIndex Color
        {
            get { return _color; }
            set { _color = value; }
        }

        public override Shadow Clone()
        {
            Shadow shadow = base.Clone();
            // The copy's interior is pointed at this shadow's color table.
            shadow.ColorTable = this.ColorTable;
            return shadow;
        }

        public static Shadow Deserialize(string definition, IColorTable table)
        {
            // The serialized text supplies every other setting; table is then applied to the
            // interior.
            Shadow clonedPatternFill = DataSerializable<Shadow>.Deserialize(definition);
            clonedPatternFill.ColorTable = table;
            return clonedPatternFill;
        }
	}
}
