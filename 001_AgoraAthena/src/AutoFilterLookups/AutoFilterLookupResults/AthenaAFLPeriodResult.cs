/*
 * Holds the outcome of a period-category lookup, since the base class is always built with the
 * IS_PERIOD category. Beside the base data it carries three lists (calculation types, reporting
 * codes and period values) plus the selected range and display settings. The constructor creates
 * the lists once and only getters expose them, so callers fill them in place with Add rather than
 * replacing them. The scalar range values (from, to, current, plus1, plus2 and max periods) are
 * plain get/set fields with no range checks and no ordering between them.
 */
using System;
using System.Collections.Generic;
using System.Web;

namespace Agora.Athena.AutoFilterLookups.AutoFilterLookupResults
{
    /// <summary>Athena AFL Period Result</summary>
    /// <remarks>Created: 3/24/2009</remarks>
    public class AthenaAFLPeriodResult : AthenaAFLResult
    {
        //Private fields
        private List<AthenaAFLPeriodCalcType> _calculationTypes; //Calculaton Types
        private List<AthenaAFLPeriodReportingCode> _reportingCodes; //Reporting Codes

        private List<AthenaAFLPeriodValueItem> _periodValues; //Period values 
        /// <summary>
        /// This field backs the property AllowZeroPeriod and defaults to false.
        /// </summary>
        private Boolean _allowZeroPeriods;
        private string _calcType;
        private string _fromValueDisplay;
        /// <summary>
        /// This is held as a plain string and is not checked against the ReportingCodes list.
        /// </summary>
        private string _reportingPeriodCode; //The currently selected reporting code

        private string _toValueDisplay;
        private int _currentPeriod;
        private int _fromValue;
        private int _plus1;
        private int _plus2;
        private int _toValue;
        /// <summary>
        /// Because this is a short, values above 32767 cannot be stored, and it defaults to 0 until
        /// set.
        /// </summary>
        private short _maxPeriods;

        //Constructors
        public AthenaAFLPeriodResult()
            : base(Agora.Engine.csDtoLookup.LS_LOOKUP_CATEGORY.IS_PERIOD)
        {
            // Allocating the lists here means the getters never return null on a fresh result. A
            // caller can still Clear them but has no way to swap in another list.
            _calculationTypes = new List<AthenaAFLPeriodCalcType>();
            _reportingCodes = new List<AthenaAFLPeriodReportingCode>();
            _periodValues = new List<AthenaAFLPeriodValueItem>();
        }

        //Public fields
        public List<AthenaAFLPeriodValueItem> PeriodValues
        {
            get { return _periodValues; }
        }

        public List<AthenaAFLPeriodReportingCode> ReportingCodes
        {
            get { return _reportingCodes; }
        }

        public List<AthenaAFLPeriodCalcType> CalculationTypes
        {
            get { return _calculationTypes; }
        }

        public short MaxPeriods
        {
            get { return _maxPeriods; }
            set { _maxPeriods = value; }
        }

        /// <summary>
        /// No check keeps FromValue at or below ToValue, so whatever the caller sets is returned
        /// unchanged.
        /// </summary>
        public int ToValue
        {
            get { return _toValue; }
            set { _toValue = value; }
        }

        public int Plus2
        {
            get { return _plus2; }
            set { _plus2 = value; }
        }

        public int Plus1
        {
            get { return _plus1; }
            set { _plus1 = value; }
        }

        public int FromValue
        {
            get { return _fromValue; }
            set { _fromValue = value; }
        }

        public int CurrentPeriod
        {
            get { return _currentPeriod; }
            set { _currentPeriod = value; }
        }

        /// <summary>
        /// The display strings are stored apart from the int values and are not derived from them,
        /// so keeping the two in step is left to the caller.
        /// </summary>
        public string ToValueDisplay
        {
            get { return _toValueDisplay; }
            set { _toValueDisplay = value; }
        }

        public string ReportingPeriodCode
        {
            get { return _reportingPeriodCode; }
            set { _reportingPeriodCode = value; }
        }

        public string FromValueDisplay
        {
            get { return _fromValueDisplay; }
            set { _fromValueDisplay = value; }
        }

        public string CalcType
        {
            get { return _calcType; }
            set { _calcType = value; }
        }

        public Boolean AllowZeroPeriod
        {
            get { return _allowZeroPeriods; }
            set { _allowZeroPeriods = value; }
        }

    }
}
