/*
 * Records the three points of a radial cut, adding a cloned third point to the two points of the
 * linear cut record.
 */
using Torvodex.onVision.Forms.Chart.Interfaces.Interiors.CuttingPoints;
using Torvodex.onVision.Forms.Chart.Interiors.Cutting.CuttingPoints;

namespace Torvodex.onVision.Forms.Chart.Interiors.Cutting.Mementos
{
    public class RadialCutMemento:LinearCutMemento
    {
        private readonly CuttingPoint _thirdCuttingPoint;

        public RadialCutMemento(CuttingPoint firstCuttingPoint,
            CuttingPoint secondCuttingPoint,
            CuttingPoint thirdCuttingPoint) : base(firstCuttingPoint, secondCuttingPoint) 
        {
            _thirdCuttingPoint = thirdCuttingPoint.Clone();

            // When fixed vertically, the third and second points are tied to this record's first
            // point, so they follow that point.
            if (_thirdCuttingPoint is CuttingPointFixedVertically)
                ((CuttingPointFixedVertically)_thirdCuttingPoint).FixedTo = this.FirstCuttingPoint;
            if (SecondCuttingPoint is CuttingPointFixedVertically)
                ((CuttingPointFixedVertically)SecondCuttingPoint).FixedTo = this.FirstCuttingPoint;
        }

        public CuttingPoint ThirdCuttingPoint
        {
            get { return _thirdCuttingPoint; }
        }
    }
}
