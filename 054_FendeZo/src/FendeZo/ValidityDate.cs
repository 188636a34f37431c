using System;
using System.Runtime.InteropServices;
using System.ComponentModel;

namespace FendeZo
{

    /// <summary>
    /// Class to store vailidity date range for sso object property.
    /// The default validity is from 1.jan 0001 to 31.dec 9999.
    /// </summary>
    [ComVisible(true)]
    [Guid("A5812A05-2261-42ef-BD44-EB8152E4EACA")]
    [Description("Class to store vailidity date range for sso object property. The default validity is from 1.jan 0001 to 31.dec 9999.")]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    public sealed class ValidityDate
    {
        /// <summary>
        /// Every member forwards to this object, so range defaults, IsStartSet/IsEndSet flags and
        /// the string format all come from it.
        /// </summary>
        private AlnoLix.Tools.SSO.ValidityDate m_valdate;

        /// <summary>
        /// default constructor.
        /// </summary>
        public ValidityDate()
        {
            m_valdate = new AlnoLix.Tools.SSO.ValidityDate();

        }

        /// <summary>
        /// property if set a start date is specified the sso object will be valid for logon beginning that date.
        /// </summary>
        [ComVisible(true), DispId(200000), Description("property if set a start date is specified the sso object will be valid for logon beginning that date.")]
        public DateTime StartDate
        {
            get
            {
                return m_valdate.StartDate;
            }
            set
            {
                // Setting a date is expected to mark it as set; SetStartDateToDefault is the way
                // to clear it again.
                m_valdate.StartDate = value;
            }


        }

        /// <summary>
        /// return true if the start date has been set
        /// </summary>
        [ComVisible(true), DispId(200010), Description("return true if the start date has been set")]
        public bool IsStartSet
        {
            get { return m_valdate.IsStartSet; }

        }

        /// <summary>
        /// set the start date back to default. 
        /// </summary>
        [ComVisible(true), DispId(200020), Description("set the start date back to default.")]
        public void SetStartDateToDefault()
        {
            m_valdate.SetStartDateToDefault();
        }


        /// <summary>
        /// property if set an end date is specified the sso object will be valid for logon till that date.
        /// </summary>
        [ComVisible(true), DispId(200030), Description("property if set an end date is specified the sso object will be valid for logon till that date.")]
        public DateTime EndDate
        {
            get
            {
                return m_valdate.EndDate;
            }
            set
            {
                m_valdate.EndDate = value;
            }


        }

        /// <summary>
        /// return true if the end date has been set.
        /// </summary>
        [ComVisible(true), DispId(200040), Description("return true if the end date has been set.")]
        public bool IsEndSet
        {
            get { return m_valdate.IsEndSet; }

        }

        /// <summary>
        /// set the end date back to default. 
        /// </summary>
        [ComVisible(true), DispId(200050), Description("set the end date back to default.")]
        public void SetEndDateToDefault()
        {
            m_valdate.SetEndDateToDefault();
        }


        /// <summary>
        /// the method checks, whether the given date is within the valid ranges.
        /// The method returns true if the date is in valid range.
        /// </summary>
        /// <param name="currentdate">date to check for validity.</param>
        [ComVisible(true), DispId(200060), Description("the method checks, whether the given date is within the valid ranges.The method returns true if the date is in valid range.")]
        public bool IsValidDate(DateTime currentdate)
        {
            // The result depends on both bounds; an unset bound falls back to the default range
            // described on the class.
            return m_valdate.IsValidDate(currentdate);
        }

        /// <summary>
        ///  serialize ther content of this class to a string.
        /// </summary>
        /// <returns>serialized string.</returns>
        [ComVisible(true), DispId(200070), Description("serialize ther content of this class to a string.")]
        public string Serialize()
        {
            // The returned string is meant to be read back by Deserialize on another instance to
            // restore the same range.
            return m_valdate.Serialize();
        }

        /// <summary>
        /// deserialize the string parameter and set the class content.
        /// </summary>
        /// <param name="input">string that needs to deserialized.</param>
        [ComVisible(true), DispId(200080), Description("deserialize the string parameter and set the class content.")]
        public void Deserialize(string input)
        {
            m_valdate.Deserialize(input);
        }

    }


}
