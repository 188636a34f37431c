/*
 * Holds the border points of a relative square from (0,0) to (1,1) and turns them into closed
 * polygons. The points are the four corners plus any cut points added where a cut meets the
 * border. Before a polygon is read, SortBorderPoints puts every point into walk order: a default
 * sort, then collection side by side from the left side to the bottom, right and top.
 * GetInternalCutPoints then walks that order, and each cut point flips whether the corners after
 * it are kept. The plain and inverted polygons therefore share the cut points and split the
 * corners between them.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using Torvodex.onVision.Forms.Chart.Interiors.Cutting.CuttingPoints;

namespace Torvodex.onVision.Forms.Chart.Interiors.Cutting.BorderCalculator
{
    public class BorderPoints
    {
        /// <summary>
        /// GetFitTo matches the corners by location, so a cut point that replaces one of them
        /// still turns the walk to the next side.
        /// </summary>
        internal static readonly BorderPoint LeftTop = new BorderPoint(new CuttingPointRelative(0, 0));
        internal static readonly BorderPoint RightTop = new BorderPoint(new CuttingPointRelative(1, 0));
        internal static readonly BorderPoint RightBottom = new BorderPoint(new CuttingPointRelative(1, 1));
        internal static readonly BorderPoint LeftBottom = new BorderPoint(new CuttingPointRelative(0, 1));

        private readonly List<BorderPoint> _points;

        internal BorderPoints()
        {
            // The corners go in unsorted; every polygon read sorts first, so their order here does
            // not matter.
            _points = new List<BorderPoint>(6);
            _points.Add(LeftTop);
            _points.Add(RightTop);
            _points.Add(LeftBottom);
            _points.Add(RightBottom);
        }

        internal BorderPoint this[int i]
        {
            get
            {
                return _points[i];
            }
        }

        internal BorderPoint AddCuttingPoint(CuttingPoint cuttingPoint)
        {
            BorderPoint newborderPoint = new BorderCuttingPoint(cuttingPoint);

            // An equal point already held is removed before the new one is added, so adding the
            // same point twice leaves one entry, and a cut point equal to a corner takes that
            // corner's place.
            BorderPoint sameLocatedBorderPoint = 
                _points.Find(delegate(BorderPoint item) { return item.Equals(newborderPoint); });

            if(sameLocatedBorderPoint != null)
                _points.Remove(sameLocatedBorderPoint);

            _points.Add(newborderPoint);

            return newborderPoint;
        }

        internal IList<BorderPoint> GetCutPoints()
        {
            SortBorderPoints();
            return GetInternalCutPoints(false);
        }

        internal IList<BorderPoint> GetInvertedCutPoints()
        {
            SortBorderPoints();
            return GetInternalCutPoints(true);
        }

        /// <summary>
        /// Closable starts as inverted; each cut point is kept and flips closable, and each other
        /// point is kept only while closable is false. For a walk order LeftTop, C1, LeftBottom,
        /// RightBottom, C2, RightTop, the plain call gives LeftTop, C1, C2, RightTop and the
        /// inverted call gives C1, LeftBottom, RightBottom, C2, each closed by repeating its first
        /// point.
        /// </summary>
        private IList<BorderPoint> GetInternalCutPoints(bool inverted)
        {
            SortBorderPoints();
            List<BorderPoint> newPoints = new List<BorderPoint>(4);

            bool closable = inverted;
            foreach (BorderPoint borderPoint in _points)
            {
                if (borderPoint is BorderCuttingPoint)
                {
                    newPoints.Add(borderPoint);
                    closable = !closable;
                }
                else
                {
                    if (!closable)
                        newPoints.Add(borderPoint);
                }
            }

            // With no cut points the inverted call keeps nothing, and the empty array is returned
            // unclosed.
            if (newPoints.Count > 0)
                newPoints.Add(newPoints[0]);

            return newPoints.ToArray();
        }

        internal int Count
        {
            get
            {
                return _points.Count;
            }
        }

        /// <summary>
        /// After the default sort, the points are collected by walking the border side by side. The
        /// side switches each time a point at a corner is taken, and fixed points are taken as they
        /// come.
        /// </summary>
        private void SortBorderPoints()
        {
            _points.Sort();
            List<BorderPoint> partialySortedPoints = new List<BorderPoint>();
            partialySortedPoints.AddRange(_points);

            _points.Clear();
            int index = 0;
            // The walk starts on the left side; index scans the remaining points and wraps to 0
            // when it runs past the end.
            FitTo fitTo = FitTo.LeftBorder;

            while (partialySortedPoints.Count > 0)
            {
                if (index >= partialySortedPoints.Count)
                    index = 0;
                BorderPoint point = partialySortedPoints[index];
                PointF screenPoint = point.Point.GetScreenPoint(
                    BorderPoint.DefaultScreenWidth,
                    BorderPoint.DefaultScreenHeight,
                    0,
                    0);
                int countBefore = partialySortedPoints.Count;
                // Fixed points are taken wherever the scan meets them, without checking which side
                // they lie on.
                if (point.Point is CuttingPointFixed)
                {
                    CuttingPointFixedVertically fixedPoint = (CuttingPointFixedVertically)point.Point;
                    _points.Add(point);
                    partialySortedPoints.Remove(point);
                }
                else
                {
                    switch (fitTo) {
                        // A side matches a point only when its coordinate equals that side's edge
                        // exactly: X 0 for left, Y height for bottom, X width for right, Y 0 for
                        // top.
                        case FitTo.LeftBorder:
                            index = AddIfEqual(partialySortedPoints, 
                                index, 
                                0 * BorderPoint.DefaultScreenWidth, 
                                screenPoint.X, 
                                point);
                            break;
                        case FitTo.BottomBorder:
                            index = AddIfEqual(partialySortedPoints,
                                index,
                                1 * BorderPoint.DefaultScreenHeight,
                                screenPoint.Y,
                                point);
                            break;
                        case FitTo.RightBorder:
                            index = AddIfEqual(partialySortedPoints,
                                index,
                                1 * BorderPoint.DefaultScreenWidth,
                                screenPoint.X,
                                point);
                            break;
                        case FitTo.TopBorder:
                            index = AddIfEqual(partialySortedPoints,
                                index,
                                0 * BorderPoint.DefaultScreenHeight,
                                screenPoint.Y,
                                point);
                            break;
                    }
                }

                // Only a point actually taken can change the side, and only when it is a corner.
                if (partialySortedPoints.Count < countBefore)
                    fitTo = GetFitTo(fitTo,point);
            }
        }

        /// <summary>
        /// When the point lies on the side, it moves to _points and index stays put, because the
        /// removal shifts the next point into that slot; otherwise index moves on.
        /// </summary>
        private int AddIfEqual(List<BorderPoint> partialySortedPoints, int index, float equalTo, float value, BorderPoint point)
        {
            if (value == equalTo)
            {
                _points.Add(point);
                partialySortedPoints.Remove(point);
            }
            else
                index++;
            
            return index;
        }

        /// <summary>
        /// Taking a corner hands the walk to the side that begins there, going left, bottom, right,
        /// top; any other point keeps the current side.
        /// </summary>
        private FitTo GetFitTo(FitTo fitTo, BorderPoint point)
        {
            if(point.Equals(LeftBottom))
                fitTo = FitTo.BottomBorder;
            else if (point.Equals(RightBottom))
                fitTo = FitTo.RightBorder;
            else if (point.Equals(RightTop))
                fitTo = FitTo.TopBorder;
            else if (point.Equals(LeftTop))
                fitTo = FitTo.LeftBorder;

            return fitTo;
        }

        internal static void DebugPrintPoints(IList<BorderPoint> points)
        {
            if (points == null)
                return;

            foreach (BorderPoint borderPoint in points)
            {
            }
        }

        private enum FitTo
        {
            LeftBorder,BottomBorder,RightBorder,TopBorder
        }
    }
}
