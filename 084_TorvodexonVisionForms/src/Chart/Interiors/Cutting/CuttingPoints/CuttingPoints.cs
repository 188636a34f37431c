using System;
using System.Drawing;
using System.Runtime.Serialization;
using Torvodex.onVision.Forms.Chart.Interfaces.Interiors.CuttingPoints;

namespace Torvodex.onVision.Forms.Chart.Interiors.Cutting.CuttingPoints
{
    /// <summary>
    /// A point a cutting runs through, placed on a shape of any size.
    /// </summary>
    [Serializable, DataContract()]
    [KnownType(typeof(CuttingPointRelative))]
    [KnownType(typeof(CuttingPointFixedVertically))]
    public abstract class CuttingPoint : ICuttingPoint
    {
        /// <summary>The point that is not set.</summary>
        public static readonly CuttingPoint Empty = new CuttingPointRelative(float.NaN, float.NaN);

        public virtual bool IsValid
        {
            get { return true; }
        }

        public abstract bool IsEmpty { get; }

        public abstract PointF GetScreenPoint(float width, float height, float left, float top);

        public abstract CuttingPoint Clone();
    }

    /// <summary>A point given as shares (0..1) of the shape's width and height.</summary>
    [Serializable, DataContract()]
    public class CuttingPointRelative : CuttingPoint
    {
        [DataMember(Name = "Position")]
        private PointF _position;

        public CuttingPointRelative(PointF position)
        {
            _position = position;
        }

        public CuttingPointRelative(float x, float y)
            : this(new PointF(x, y))
        {
        }

        public PointF Position
        {
            get { return _position; }
        }

        public override bool IsEmpty
        {
            get { return float.IsNaN(_position.X) || float.IsNaN(_position.Y); }
        }

        public override PointF GetScreenPoint(float width, float height, float left, float top)
        {
            return new PointF(left + _position.X * width, top + _position.Y * height);
        }

        public override CuttingPoint Clone()
        {
            return new CuttingPointRelative(_position);
        }

        public override string ToString()
        {
            return string.Format("{0}; {1}", _position.X, _position.Y);
        }
    }

    /// <summary>A point that takes one of its dimensions from another point.</summary>
    [Serializable, DataContract()]
    public abstract class CuttingPointFixed : CuttingPoint
    {
        [DataMember(Name = "FixedTo")]
        private CuttingPoint _fixedTo;

        protected CuttingPointFixed(CuttingPoint fixedTo)
        {
            _fixedTo = fixedTo;
        }

        public CuttingPoint FixedTo
        {
            get { return _fixedTo; }
            set { _fixedTo = value; }
        }

        /// <summary>Valid only where the point it is fixed to is set.</summary>
        public override bool IsValid
        {
            get { return _fixedTo != null && !_fixedTo.IsEmpty; }
        }
    }

    /// <summary>
    /// A point on the vertical line through the point it is fixed to: its X is the same, its Y a
    /// share of the shape's height.
    /// </summary>
    [Serializable, DataContract()]
    public class CuttingPointFixedVertically : CuttingPointFixed
    {
        [DataMember(Name = "Y")]
        private float _y;

        public CuttingPointFixedVertically(CuttingPoint fixedTo, float y)
            : base(fixedTo)
        {
            _y = y;
        }

        public float Y
        {
            get { return _y; }
        }

        public override bool IsEmpty
        {
            get { return float.IsNaN(_y); }
        }

        public override PointF GetScreenPoint(float width, float height, float left, float top)
        {
            PointF anchor = FixedTo.GetScreenPoint(width, height, left, top);
            return new PointF(anchor.X, top + _y * height);
        }

        public override CuttingPoint Clone()
        {
            return new CuttingPointFixedVertically(FixedTo, _y);
        }

        public override string ToString()
        {
            return string.Format("|{0}; {1}", FixedTo, _y);
        }
    }
}
