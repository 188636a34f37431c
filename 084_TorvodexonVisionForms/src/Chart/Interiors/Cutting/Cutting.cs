/*
 * Holds the common state of a shape cutting: two cutting points, each checked with IsValid when
 * set, and an Invert flag. Subclasses build the clipping path in GetCuttingPath and take their
 * border points from GetCuttingPoints. AsLinear, AsRadial and AsNone switch the kind of cutting by
 * passing this instance to another subclass's constructor, and the copy constructor clones the
 * points so a copy shares none with its source.
 */
using System.Collections.Generic;
using System.Drawing.Drawing2D;
using Torvodex.onVision.Forms.Chart.Interfaces.Interiors;
using Torvodex.onVision.Forms.Chart.Interiors.Cutting.CuttingPoints;
using Torvodex.onVision.Forms.Chart.Interiors.Cutting.BorderCalculator;
using System.Runtime.Serialization;
using System;
using System.Diagnostics;

namespace Torvodex.onVision.Forms.Chart.Interiors.Cutting
{
	[Serializable, DataContract()]
	public abstract class Cutting : ICutting, IMementable
	{
        [DataMember(Name = "Invert")]
        private bool _invert;

        public bool Invert
        {
            get { return _invert; }
            set { _invert = value; }
        }

		[DataMember(Name = "FirstCuttingPoint")]
		private CuttingPoint _firstCuttingPoint = CuttingPoint.Empty;
		public CuttingPoint FirstCuttingPoint
		{
			get { return _firstCuttingPoint; }
			set 
            { 
                if (!value.IsValid)
    				throw new ArgumentException("One of the dimensions has to be fixed!");

                _firstCuttingPoint = value; 
            }
		}

		[DataMember(Name = "SecondCuttingPoint")]
		private CuttingPoint _secondCuttingPoint = CuttingPoint.Empty;
		public CuttingPoint SecondCuttingPoint
		{
			get { return _secondCuttingPoint; }
			set 
            { 
                if (!value.IsValid)
    				throw new ArgumentException("One of the dimensions has to be fixed!");

                _secondCuttingPoint = value; 
            }
		}
        internal Cutting() { }

		internal Cutting(Cutting other)
		{
			_firstCuttingPoint = other._firstCuttingPoint.Clone();
			_secondCuttingPoint = other._secondCuttingPoint.Clone();

			// A vertically fixed second point is re-anchored to this copy's first point, so it is
			// not tied to whatever first point the clone carried over.
			if (_secondCuttingPoint is Interiors.Cutting.CuttingPoints.CuttingPointFixedVertically)
				((Interiors.Cutting.CuttingPoints.CuttingPointFixedVertically)_secondCuttingPoint).FixedTo = FirstCuttingPoint;

		}

		public ICutting AsLinear()
		{
			return new LinearCut(this);
		}
		
		public ICutting AsRadial()
		{
			return new RadialCut(this);
		}

		public ICutting AsNone()
		{
			return new UnCut(this);
		}

		public abstract GraphicsPath GetCuttingPath(GraphicsPath shapePath);

		public readonly static ICutting UnCut = new UnCut();

        /// <summary>
        /// Because of the Conditional attribute, calls to this method are dropped wherever DEBUG is
        /// not defined at the call site.
        /// </summary>
        [Conditional("DEBUG")]
        public abstract void DebugValidate();

        /// <summary>
        /// Both points must report IsValid; a cutting built with the parameterless constructor
        /// still holds its initial points until both are set.
        /// </summary>
        protected bool IsCuttingShapeValid()
        {
            if (!FirstCuttingPoint.IsValid)
                return false;
            if (!SecondCuttingPoint.IsValid)
                return false;
            return true;
        }

        /// <summary>
        /// Invert true takes GetInvertedCutPoints and false takes GetCutPoints; the list comes
        /// straight from borderPoints.
        /// </summary>
        protected IList<BorderPoint> GetCuttingPoints(BorderPoints borderPoints)
        {
            IList<BorderPoint> points = null;

            if (Invert)
                points = borderPoints.GetInvertedCutPoints();
            else
                points = borderPoints.GetCutPoints();
            return points;
        }

        public abstract ICutting Clone();

        public abstract Memento CreateMemento();

        public abstract void SetMemento(Memento memento);
	}
}
