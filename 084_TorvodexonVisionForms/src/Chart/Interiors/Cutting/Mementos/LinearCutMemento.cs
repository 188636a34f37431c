using Torvodex.onVision.Forms.Chart.Interfaces.Interiors;
using Torvodex.onVision.Forms.Chart.Interiors.Cutting.CuttingPoints;

namespace Torvodex.onVision.Forms.Chart.Interiors.Cutting.Mementos
{
    /// <summary>
    /// Keeps a copy of two cutting points. A vertically fixed second point is tied to this
    /// memento's first point.
    /// </summary>
    public class LinearCutMemento : Memento
    {
        private readonly CuttingPoint _firstCuttingPoint;
        private readonly CuttingPoint _secondCuttingPoint;

        public LinearCutMemento(CuttingPoint firstCuttingPoint, CuttingPoint secondCuttingPoint)
        {
            _firstCuttingPoint = firstCuttingPoint.Clone();
            _secondCuttingPoint = secondCuttingPoint.Clone();
            if (_secondCuttingPoint is CuttingPointFixedVertically)
                ((CuttingPointFixedVertically)_secondCuttingPoint).FixedTo = _firstCuttingPoint;
        }

        public CuttingPoint FirstCuttingPoint
        {
            get { return _firstCuttingPoint; }
        }

        public CuttingPoint SecondCuttingPoint
        {
            get { return _secondCuttingPoint; }
        }
    }

    /// <summary>The memento of a cutting without state.</summary>
    public sealed class EmptyMemento : Memento
    {
        public static readonly EmptyMemento Empty = new EmptyMemento();

        private EmptyMemento()
        {
        }
    }
}
