/*
 * Plain data holder for one calculation type that a period lookup result can offer. It holds a
 * code, a description, three independent visibility flags and a period selection mode, each
 * exposed through an unchecked get/set property. Instances are collected in
 * AthenaAFLPeriodResult.CalculationTypes.
 */
using System;
using System.Web;


namespace Agora.Athena.AutoFilterLookups.AutoFilterLookupResults
{
    /// <summary>Athena AFL Period CalcType</summary>
    /// <remarks>Created: 3/24/2009</remarks>
    public class AthenaAFLPeriodCalcType
    {
        //Private fields
        private string _Code;
        /// <summary>
        /// Code and Description start as null, not empty, until a caller assigns them.
        /// </summary>
        private string _Description;
        /// <summary>
        /// The three visibility flags are separate booleans that nothing here ties together, so any
        /// mix is allowed, and each defaults to false.
        /// </summary>
        private Boolean _Plus1Visible;
        private Boolean _Plus2Visible;
        private Boolean _Plus3Visible;
        /// <summary>
        /// Until it is set, the selection mode holds the enum's zero value, and the setter does no
        /// validation.
        /// </summary>
        private Agora.Engine.csDtoLookup.LS_LOOKUP_PERIOD_SELECTION _SelectionMode;

        public AthenaAFLPeriodCalcType()
        {
            //constructor
        }

        //Public fields
        public Agora.Engine.csDtoLookup.LS_LOOKUP_PERIOD_SELECTION SelectionMode
        {
            get { return _SelectionMode; }
            set { _SelectionMode = value; }
        }

        public Boolean IsPlus3Visible
        {
            get { return _Plus3Visible; }
            set { _Plus3Visible = value; }
        }

        public Boolean IsPlus2Visible
        {
            get { return _Plus2Visible; }
            set { _Plus2Visible = value; }
        }

        public Boolean IsPlus1Visible
        {
            get { return _Plus1Visible; }
            set { _Plus1Visible = value; }
        }

        public string Description
        {
            get { return _Description; }
            set { _Description = value; }
        }

        public string Code
        {
            get { return _Code; }
            set { _Code = value; }
        }
    }
}
