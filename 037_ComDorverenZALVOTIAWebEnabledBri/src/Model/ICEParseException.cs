/*
 * Parse failure type raised for ICE workbook errors, carrying optional extra text and an inner
 * exception up through the SSException base.
 */
using System;
using LansaRio.Common.Util.Error;
namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model
{
    public class ICEParseException : SSException
    {
        private const string EXCEPTION_ID = "2001-1";
        public ICEParseException(Exception inner) : this(string.Empty, inner) { }
        public ICEParseException(string extraInfo, Exception inner) : base(inner, extraInfo)
        {
            // The check runs after the base constructor, and the single-argument constructor
            // passes an empty string, which passes.
            ArgumentHelper.CheckNotNull("extraInfo", extraInfo);
        }
        private static readonly string __SSRES__USER = "The exception occured when parse the .ice file. {0}";
        private static readonly string __SSRES__DETAIL = "The exception occured when parse the .ice file. {0}";
    }
}
