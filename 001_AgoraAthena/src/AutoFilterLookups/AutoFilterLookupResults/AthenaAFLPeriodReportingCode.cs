using System.Web;


namespace Agora.Athena.AutoFilterLookups.AutoFilterLookupResults
{
    /// <summary>Athena AFL Period Definition</summary>
    /// <remarks>Created: 3/24/2009</remarks>
    public class AthenaAFLPeriodReportingCode
    {
        //Private fields
        private string _code; //calend definition code
        /// <summary>
        /// Stored apart from CurrentPeriod, so the display text and the number can disagree if only
        /// one of them is set.
        /// </summary>
        private string _currentPeriodDisplay; //Current Period format: YYYYMM
        private int _currentPeriod; //Current Period

        /// <summary>
        /// Holds one reporting calendar code and its current period; it is a plain value holder
        /// with no validation.
        /// </summary>
        public AthenaAFLPeriodReportingCode()
        {
            //constructor
        }

        //Public fields
        public int CurrentPeriod
        {
            get { return _currentPeriod; }
            set { _currentPeriod = value; }
        }

        public string CurrentPeriodDisplay
        {
            get { return _currentPeriodDisplay; }
            set { _currentPeriodDisplay = value; }
        }

        public string Code
        {
            get { return _code; }
            set { _code = value; }
        }
    }
}
