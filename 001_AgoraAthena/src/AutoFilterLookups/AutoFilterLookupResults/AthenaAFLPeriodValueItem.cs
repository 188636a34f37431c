/*
 * Pairs one period number with its display text as an entry in AthenaAFLPeriodResult.PeriodValues.
 * Both properties are unchecked get/set, and the text is not derived from the number.
 */
using System.Web;


namespace Agora.Athena.AutoFilterLookups.AutoFilterLookupResults
{
    /// <summary>Athena AFL Period Value Item</summary>
    /// <remarks>Created: 3/24/2009</remarks>
    public class AthenaAFLPeriodValueItem
    {

        private int _period;
        private string _periodDisplay;

        public AthenaAFLPeriodValueItem()
        {
            //constructor
        }

        public string PeriodDisplay
        {
            get { return _periodDisplay; }
            set { _periodDisplay = value; }
        }

        public int Period
        {
            get { return _period; }
            set { _period = value; }
        }
    }
}
