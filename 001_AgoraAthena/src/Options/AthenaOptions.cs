/*
 * Holds workbook-wide settings: default format strings, custom fill lists, the circular-reference
 * iteration limit, calculation mode, 1904 date mode and single-page mode. AthenaCustomLists seeds
 * four built-in day and month lists that cannot be removed; user lists are appended after them.
 * Changing CalculationMode raises AthenaCalculationModeChanged, but only when the new value
 * differs. Save and Load write and read a fixed sequence of fields on a binary stream, so both
 * must keep the same order and types.
 */
using System;
using System.Collections.Generic;

using Agora.Athena.Datasources;
using System.IO;


namespace Agora.Athena.Options
{
    public class AthenaCustomLists
    {
        /// <summary>
        /// Indexes 0..3 hold the built-in lists loaded by the constructor, and every index below
        /// this value counts as default.
        /// </summary>
        const int DefaultListCount = 4;


        /// <summary>
        /// Each inner list is one ordered sequence, for example Mon through Sun.
        /// </summary>
        List<List<string>> _lists = new List<List<string>>();

        public AthenaCustomLists()
        {
            LoadDefaultLists();
        }

        void LoadDefaultLists()
        {

            // Order matters here: these four calls fill indexes 0..3, matching DefaultListCount.
            this.Add(new List<string>() { "Mon", "Tue", "Wed", "Thu", "Fri", "Sat", "Sun" });
            this.Add(new List<string>() { "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday", "Sunday" });
            this.Add(new List<string>() { "Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec" });
            this.Add(new List<string>() { "January", "February", "March", "April", "May", "June", "July", "August", "September", "October", "November", "December" });
        }

        /// <summary>
        /// There is no check for null or duplicates. The caller's list object is stored as given,
        /// so later changes made through that reference show up here.
        /// </summary>
        public void Add(List<string> list)
        {
            _lists.Add(list);
        }

        /// <summary>
        /// Any index below 4, negatives included, throws before RemoveAt is reached. With 6 lists,
        /// index 6 gets past the check and RemoveAt raises ArgumentOutOfRangeException. A
        /// successful removal shifts later user lists down by one.
        /// </summary>
        public void Remove(int index)
        {
            if(index < DefaultListCount)
            {
                throw new Exception("Cannot Remove Default Lists");
            }
                
            _lists.RemoveAt(index);
        }

        /// <summary>
        /// Negative indexes also report true.
        /// </summary>
        public bool IsDefaultList(int index)
        {
            if (index < DefaultListCount)
            {
                return true;
            }
            return false;
        }

        public int Count
        {
            get
            {
                return _lists.Count;
            }
        }

        public List<string> this[int index]
        {
            get
            {
                return _lists[index];
            }
        }

        public void Save( BinaryWriter bw)
        {
            

        }

        public void Load(BinaryReader br)
        {


        }

    }


    public class AthenaOptions
    {

        /// <summary>
        /// Positive and negative sections are separated by ';'. For example, 1234.5 shows as
        /// $1,234.50 and -2 shows as -$2.00.
        /// </summary>
        string _defaultCurrencyFormat = "$#,##0.00;-$#,##0.00";
        string _defaultNumberFormat = "#,##0.00;-#,##0.00";
        string _defaultFractionFormat = "# ?/?";
        string _defaultPercentageFormat = "#%";
        string _defaultDateFormat = "yyyy/mm/dd";
        string _defaultTimeFormat = "hh:mm:ss";
        string _defaultDateTimeFormat = "yyyy/mm/dd hh:mm:ss";

        AthenaCustomLists _customLists = new AthenaCustomLists();

        /// <summary>
        /// Defaults to 100 iterations; the setter stores any value with no range check.
        /// </summary>
        int _circularReferenceIterations = 100;

        public AthenaOptions()
        {
           
        }

        

        public delegate void AthenaCalculationModeChangedHandler(AthenaCalculationModes mode);

        public event AthenaCalculationModeChangedHandler AthenaCalculationModeChanged;

        /// <summary>
        /// Does nothing when there are no subscribers; handlers receive the mode already stored in
        /// _calcMode.
        /// </summary>
        protected void FireAthenaCalculationModeChanged()
        {
            if( AthenaCalculationModeChanged != null)
            {
                AthenaCalculationModeChanged(_calcMode);
            }
        }

        public string DefaultDateTimeFormat
        {
            get
            {
                return _defaultDateTimeFormat;
            }
            set
            {
                _defaultDateTimeFormat = value;
            }
        }

        public string DefaultDateFormat
        {
            get
            {
                return _defaultDateFormat;
            }
            set
            {
                _defaultDateFormat = value;
            }
        }
        public string DefaultTimeFormat
        {
            get
            {
                return _defaultTimeFormat;
            }
            set
            {
                _defaultTimeFormat = value;
            }
        }


        public string DefaultPercentageFormat
        {
            get
            {
                return _defaultPercentageFormat;
            }
            set
            {
                _defaultPercentageFormat = value;
            }
        }


        public string DefaultFractionFormat
        {
            get
            {
                return _defaultFractionFormat;
            }
            set
            {
                _defaultFractionFormat = value;
            }
        }

        public string DefaultNumberFormat
        {
            get
            {
                return _defaultNumberFormat;
            }
            set
            {
                _defaultNumberFormat = value;
            }
        }

        public string DefaultCurrencyFormat
        {
            get
            {
                return _defaultCurrencyFormat;
            }
            set
            {
                _defaultCurrencyFormat = value;
            }
        }

        bool _UseExcelStyleNegPowers;

        public bool UseExcelStyleNegPowers
        {
            get
            {
                return _UseExcelStyleNegPowers;
            }
            set
            {
                _UseExcelStyleNegPowers = value;
            }
        }

        public AthenaCustomLists CustomLists
        {
            get
            {
                return _customLists;
            }
        }

        public int CircularReferenceIterations
        {
            get
            {
                return _circularReferenceIterations;
            }
            set
            {
                _circularReferenceIterations = value;
            }
        }

        AthenaCalculationModes _calcMode;

        public AthenaCalculationModes CalculationMode
        {
            get
            {
                return _calcMode;
            }
            // Setting the same mode again raises no event. The field is updated before the event
            // fires, so handlers that read CalculationMode see the new value.
            set
            {
                if( _calcMode != value)
                {
                    _calcMode = value;
                    FireAthenaCalculationModeChanged();
                }
            }
        }

        bool _is1904DateMode;

        public bool Is1904DateMode
        {
            get
            {
                return _is1904DateMode;
            }
            set
            {
                _is1904DateMode = value;
            }
        }


        bool _isSinglePageMode;

        public bool IsSinglePageMode
        {
            get
            {
                return _isSinglePageMode;
            }
            set
            {
                _isSinglePageMode = value;
            }
        }

        /// <summary>
        /// Writes, in order: the iteration count as Int32, the calculation mode as Int16 and the
        /// single-page flag as Boolean, then passes the writer to the custom lists. The format
        /// strings, 1904 mode and negative-power flag are not written.
        /// </summary>
        internal void Save( BinaryWriter bw)
        {
            bw.Write(_circularReferenceIterations);
            bw.Write((short)_calcMode);
            bw.Write(_isSinglePageMode);
            _customLists.Save(bw);
        }

        /// <summary>
        /// Reads in exactly the order Save writes. Assigning _calcMode directly skips the change
        /// event, and fields that Save does not write keep their current values.
        /// </summary>
        internal void Load(BinaryReader br)
        {
            _circularReferenceIterations = br.ReadInt32();
            _calcMode = (AthenaCalculationModes)br.ReadInt16();
            _isSinglePageMode = br.ReadBoolean();
            _customLists.Load(br);
        }


    }
}
