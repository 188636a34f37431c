/*
 * Cuts a shape with a straight line combined with a circle. The first and second cutting points
 * define the line, and the third point helps define a circle through the line's border crossings.
 * GetCuttingPath decides on which side of the line the third point lies and builds a LinearCut for
 * that side. It then calls CalculateCircle to fill the shared center and radius fields, unites the
 * circle with the linear cut, and clips the result to the shape. Constructors, mementos and
 * serialization carry the three points, while center and radius are recomputed whenever a path is
 * requested.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace Torvodex.onVision.Forms.Chart.Interiors.Cutting
{
    /// <summary>
    /// Reprezentuje element oderzniety okregiem
    /// </summary>
    [DataContract]
    [Serializable]
    public class RadialCut : Cutting, Torvodex.onVision.Forms.Chart.Interfaces.Interiors.IRadialCutting
    {
        /// <summary>
        /// Tworzy nowy obiekt RadiaCut
        /// </summary>
        public RadialCut()
        {
            InitializeDefaultPointsPosition();
        }

        /// <summary>
        /// Copies the base state of any cutting. If the source has no first point, all three points
        /// get defaults. The third point is then replaced either by a clone of the source's third
        /// point or, when the source is not radial, by the relative position (0.3, 0.6).
        /// </summary>
        internal RadialCut(Cutting other)
            : base(other)
        {
            if (FirstCuttingPoint.IsEmpty)
                InitializeDefaultPointsPosition();
            if (other is RadialCut)
            {
                _thirdCuttingPoint = (other as RadialCut)._thirdCuttingPoint.Clone();
                // A vertically fixed clone is re-bound to this instance's FirstCuttingPoint, so it
                // follows this cut's first point.
                if (_thirdCuttingPoint is CuttingPoints.CuttingPointFixedVertically)
                    ((CuttingPoints.CuttingPointFixedVertically)_thirdCuttingPoint).FixedTo = FirstCuttingPoint;
            }
            else
                _thirdCuttingPoint = new CuttingPoints.CuttingPointRelative(new PointF(0.3f, 0.6f));
        }

        /// <summary>
        /// Default relative positions are a horizontal line at 30% of the height running across the
        /// full width, with the third point at the middle.
        /// </summary>
        private void InitializeDefaultPointsPosition()
        {
            FirstCuttingPoint = new CuttingPoints.CuttingPointRelative(new PointF(0, 0.3f));
            SecondCuttingPoint = new CuttingPoints.CuttingPointRelative(new PointF(1f, 0.3f));
            _thirdCuttingPoint = new CuttingPoints.CuttingPointRelative(new PointF(0.5f, 0.5f));            
        }

        public override Torvodex.onVision.Forms.Chart.Interfaces.Interiors.ICutting Clone()
        {
            return AsRadial();
        }

        [DataMember(Name = "ThirdCuttingPoint")]
        private CuttingPoints.CuttingPoint _thirdCuttingPoint = CuttingPoints.CuttingPoint.Empty;
        /// <summary>
        /// Trzeci punkt wyznaczający kąt cięcia
        /// </summary>
        public CuttingPoints.CuttingPoint ThirdCuttingPoint
        {
            get
            {
                return _thirdCuttingPoint;
            }
            set
            {
                _thirdCuttingPoint = value;
            }
        }

        /// <summary>
        /// Set by CalculateCircle in the coordinates of the bounds passed to it. It stays empty and
        /// zero until a circle has been calculated, and it is not stored in the memento.
        /// </summary>
        [DataMember(Name = "CenterPoint")]
        private PointF _centerPoint = PointF.Empty;
        /// <summary>
        /// Zwraca środek koła użytego do odcięcia
        /// </summary>
        public PointF Center { get { return _centerPoint; } }

        [DataMember(Name = "Radius")]
        private float _radius;
        /// <summary>
        /// Zwraca promień koła użytego do odcięcia
        /// </summary>
        public float Radius { get { return _radius; } }

        /// <summary>
        /// Zwraca ścieżkę cięcia elementu
        /// </summary>
        /// <param name="shapePath">Element dla którego wyznaczana jest ścieżka</param>
        /// <returns>Ścieżka cięcia elementu</returns>
        public override GraphicsPath GetCuttingPath(GraphicsPath shapePath)
        {
            // When the cutting shape is not valid, the input path itself is returned rather than a
            // copy.
            if (!this.IsCuttingShapeValid())
                return shapePath;
            RectangleF boundaryRectangle = shapePath.GetBounds();

            bool circlePointAboveCuttingLine = this.IsCirclePointAboveCuttingLine(boundaryRectangle);

            LinearCut linearCut = new LinearCut();
            linearCut.FirstCuttingPoint = this.FirstCuttingPoint;
            linearCut.SecondCuttingPoint = this.SecondCuttingPoint;
            // Invert is set when the third point is not on the larger-Y side of the line, so the
            // side kept by the linear cut depends on where the third point lies.
            linearCut.Invert = !circlePointAboveCuttingLine;
            GraphicsPath linearCutPath = linearCut.GetCuttingPath(shapePath);

            CalculateCircle(boundaryRectangle);
            GraphicsPath circlePath = new GraphicsPath();
            circlePath.AddEllipse(_centerPoint.X - _radius, _centerPoint.Y - _radius, _radius * 2, _radius * 2);
            // The union of the linear cut and the whole circle is clipped by the final
            // intersection, because the circle can extend beyond the shape.
            Region unitedRegion = new Region(linearCutPath);
            unitedRegion.Union(circlePath);
            unitedRegion.Intersect(shapePath);
            GraphicsPath result = new GraphicsPath();
            // The region becomes a path made of its scan rectangles under an identity matrix, so
            // curved edges come out as rectangle steps. An empty region gives an empty path.
            RectangleF[] cutRegionRectangles = unitedRegion.GetRegionScans(new System.Drawing.Drawing2D.Matrix());
            if (cutRegionRectangles.Length > 0)
                result.AddRectangles(unitedRegion.GetRegionScans(new System.Drawing.Drawing2D.Matrix()));

            return result;
        }

        /// <summary>
        /// Fits y = slope·x + b through the first two screen points and returns true only when the
        /// third point's Y is greater than the line's Y at the same X. For example, start (0,30),
        /// end (100,30) and third (50,50) give slope 0, b 30 and a crossing of 30 &lt; 50, so the
        /// result is true.
        /// </summary>
        private bool IsCirclePointAboveCuttingLine(System.Drawing.RectangleF boundary)
        {
            float width = boundary.Width;
            float height = boundary.Height;
            float left = boundary.Left;
            float top = boundary.Top;
            PointF screenStartPoint = this.FirstCuttingPoint.GetScreenPoint(width, height, left, top);
            PointF screenEndPoint = this.SecondCuttingPoint.GetScreenPoint(width, height, left, top);
            PointF screenThirdPoint = this.ThirdCuttingPoint.GetScreenPoint(width, height, left, top);

            double slope = (screenEndPoint.Y - screenStartPoint.Y) / (screenEndPoint.X - screenStartPoint.X);
            double b = screenStartPoint.Y - slope * screenStartPoint.X;

            double yCrossing = slope * screenThirdPoint.X + b;
            bool result = false;
            if (yCrossing < screenThirdPoint.Y)
                result = true;
            return result;
        }

        /// <summary>
        /// Wyznaczenie położenia koła, które przecinane jest 
        /// </summary>
        public void CalculateCircle(RectangleF boundary)
        {
            // Both cutting points are registered, and GetCuttingPoints returns the border points
            // that the loop below walks in reverse order.
            BorderCalculator.BorderPoints borderPoints = new BorderCalculator.BorderPoints();
            borderPoints.AddCuttingPoint(this.FirstCuttingPoint);
            borderPoints.AddCuttingPoint(this.SecondCuttingPoint);
            IList<BorderCalculator.BorderPoint> cuttingPoints = GetCuttingPoints(borderPoints);

            float width = boundary.Width;
            float height = boundary.Height;
            float left = boundary.Left;
            float top = boundary.Top;

            PointF circleStartPoint = PointF.Empty;
            PointF tempPoint = PointF.Empty;
            // cuttingPointSet flips on each BorderCuttingPoint, so crossings are taken in pairs.
            // The first crossing of a pair becomes the circle start, and the second closes a
            // circle through that start, the third point and itself.
            bool cuttingPointSet = false;
            foreach (BorderCalculator.BorderPoint bp in cuttingPoints.Reverse())
            {
                if (bp is BorderCalculator.BorderCuttingPoint)
                {
                    cuttingPointSet = !cuttingPointSet;
                    if (cuttingPointSet)
                    {
                        // Both branches only set the start to this crossing's screen point, and
                        // tempPoint carries nothing out of the block.
                        if (circleStartPoint != PointF.Empty)
                        {
                            tempPoint = bp.Point.GetScreenPoint(width, height, left, top);
                            circleStartPoint = tempPoint;
                            tempPoint = PointF.Empty;
                        }
                        else
                            circleStartPoint = bp.Point.GetScreenPoint(width, height, left, top);
                    }
                    else
                    {
                        PointF endPoint = bp.Point.GetScreenPoint(width, height, left, top);
                        PointF thirdPoint = this._thirdCuttingPoint.GetScreenPoint(width, height, left, top);
                        // Each closed pair overwrites center and radius, so the last pair reached
                        // in the reversed walk decides the final circle. The closing point becomes
                        // the next start.
                        this._centerPoint = CalculateCenter(circleStartPoint, thirdPoint, endPoint);
                        this._radius = CalculateRadius(_centerPoint, circleStartPoint);
                        circleStartPoint = endPoint;
                    }
                }
                else
                {
                    // Any other border point also replaces the start, so a pair's start is the
                    // latest point seen before its closing crossing.
                    if (circleStartPoint == PointF.Empty)
                        circleStartPoint = bp.Point.GetScreenPoint(width, height, left, top);
                    else
                    {
                        tempPoint = bp.Point.GetScreenPoint(width, height, left, top);
                        circleStartPoint = tempPoint;
                        tempPoint = PointF.Empty;
                    }
                }
            }
        }

        /// <summary>
        /// Tworzy memento dla wycinania
        /// </summary>
        /// <returns>Utworzone memento</returns>
        public override Memento CreateMemento()
        {
            // Only the three points are stored, because center and radius are rebuilt on the next
            // GetCuttingPath.
            return new Torvodex.onVision.Forms.Chart.Interiors.Cutting.Mementos.RadialCutMemento(this.FirstCuttingPoint, this.SecondCuttingPoint, this._thirdCuttingPoint);
        }

        /// <summary>
        /// Ustawia wartości wycinania na wartości pochodzące z memento
        /// </summary>
        /// <param name="memento">Stan dla punktu</param>
        public override void SetMemento(Memento memento)
        {
            Torvodex.onVision.Forms.Chart.Interiors.Cutting.Mementos.RadialCutMemento radialCutMemento = memento as Torvodex.onVision.Forms.Chart.Interiors.Cutting.Mementos.RadialCutMemento;
            // A memento of any other type is ignored and leaves the points unchanged.
            if (radialCutMemento != null)
            {
                this.FirstCuttingPoint = radialCutMemento.FirstCuttingPoint;
                this.SecondCuttingPoint = radialCutMemento.SecondCuttingPoint;
                this._thirdCuttingPoint = radialCutMemento.ThirdCuttingPoint;
            }
        }

        /// <summary>
        /// Euclidean distance; for example, center (1,0) and point (0,0) give a radius of 1.
        /// </summary>
        private static float CalculateRadius(PointF center, PointF pointOnCircle)
        {
            float xDiff = pointOnCircle.X - center.X;
            float yDiff = pointOnCircle.Y - center.Y;
            return (float)Math.Sqrt(xDiff * xDiff + yDiff * yDiff);
        }

        /// <summary>
        /// Computes the circumcenter of three points using the determinant formula. The variable x
        /// holds twice the Y coordinate and y holds twice the X coordinate, which is why they are
        /// swapped and halved on return. For example, (0,0), (1,1) and (2,0) give x = 0/−2 = 0 and
        /// y = 4/2 = 2, so the result is (1,0).
        /// </summary>
        private static PointF CalculateCenter(PointF first, PointF second, PointF third)
        {
            double firstPointSquaredAbs = first.X * first.X + first.Y * first.Y;
            double secondPointSquaredAbs = second.X * second.X + second.Y * second.Y;
            double thirdPointSquaredAbs = third.X * third.X + third.Y * third.Y;

            double x = (firstPointSquaredAbs * (third.X - second.X) + secondPointSquaredAbs * (first.X - third.X) + thirdPointSquaredAbs * (second.X - first.X))
              / (first.Y * (third.X - second.X) + second.Y * (first.X - third.X) + third.Y * (second.X - first.X));

            double y = (firstPointSquaredAbs * (third.Y - second.Y) + secondPointSquaredAbs * (first.Y - third.Y) + thirdPointSquaredAbs * (second.Y - first.Y))
              / (first.X * (third.Y - second.Y) + second.X * (first.Y - third.Y) + third.X * (second.Y - first.Y));

            return new PointF((float)y / 2.0f, (float)x / 2.0f);
        }

        public override void DebugValidate()
        {
            
        }
    }
}
