/*
 * Holds a non-negative ID filter that is either one value (To is 0) or an inclusive From-To range,
 * with "*" stored as 0 to Int32.MaxValue. The property setters enforce the range rules. Text from
 * DisplayValue goes through TryParse, which builds a throwaway ID so that the same setters
 * validate parsed ranges. InRange applies the filter to a log object's ID, and Save and Load write
 * and read the two bounds as XML elements.
 */
using System;
using System.Linq;
using System.Text.RegularExpressions;
using AlnoLix.LogAPI;
using Torvodex.Common.Tools.Xml;

namespace AlnoLix.Tools.Configuration
{
    /// <summary>
    /// Description of a range (also on 1 value) of id's on wich a filter works.
    /// </summary>
    public class ID
    {
        private int _from;
        /// <summary>
        /// A value of 0 here means "single value", so 0 can never act as a real upper bound of a
        /// range.
        /// </summary>
        private int _to;

        /// <summary>
        /// Both bounds stay 0, which InRange treats as matching only ID 0.
        /// </summary>
        internal ID()
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public ID(Int32 from, Int32 to)
        {
            // From is set while _to is still 0, so its upper-bound check is skipped and the To
            // setter does the comparison; ID(5, 3) throws there because 3 is nonzero and below 5.
            this.From = from;
            this.To = to;
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public ID(Int32 from)
        {
            this.From = from;
            this.To = 0;
        }

        /// <summary>
        /// <seealso cref="Configuration"/>
        /// </summary>
        public int From { get { return _from; } set { if (value < 0 || (_to > 0 && value > _to)) throw new DWCoreToolsConfigurationBadLogFilterValueException(); _from = value; } }

        /// <summary>
        /// <seealso cref="Configuration"/>
        /// </summary>
        public int To { get { return _to; } set { if (value < 0 || (_from > 0 && value != 0 && value < _from)) throw new DWCoreToolsConfigurationBadLogFilterValueException(); _to = value; } }

        /// <summary>
        /// Retrieves a string representation that can be used in the
        /// user interface.
        /// </summary>
        /// <returns>A string containing the Id value for user interface.</returns>
        public string DisplayValue {
            get {
                // Only the exact pair produced by parsing "*" shows as the wildcard; a range such
                // as 0-100 prints normally.
                if (_from == 0 && _to == Int32.MaxValue) {
                    return "*";
                }

                // A range whose ends are equal, such as ID(7, 7), prints as "7", the same as
                // ID(7).
                if (_to > 0 && _from != _to) {
                    return String.Format("{0}-{1}", _from, _to);
                }

                return _from.ToString();
            }

            set {
                int tFrom = 0;
                int tTo = 0;
                TryParse(value.Trim(), out tFrom, out tTo);
                // _to is cleared first so the From setter does not compare against the old upper
                // bound: changing 1-5 to "10-20" would otherwise throw because 10 exceeds 5. A
                // null value throws on Trim.
                _to = 0;
                this.From = tFrom;
                this.To = tTo;
            }
        }

        /// <summary>
        /// See if a logObject is in the range defined by this Id
        /// </summary>
        /// <param name="logObject"></param>
        /// <returns>True if the logObject is in the range, else false</returns>
        public Boolean InRange(ILogObject logObject) {
            // With _to at 0 only an exact match counts; otherwise both ends are inclusive, so the
            // wildcard 0 to Int32.MaxValue accepts every non-negative ID.
            if (_to == 0) {
                if (logObject.ID == _from) {
                    return true;
                }
            } else {
                if (logObject.ID >= _from && logObject.ID <= _to) {
                    return true;
                }
            }
            return false;
        }

        internal ID DeepCopy() {
            return new ID(_from, _to);
        }

        internal void Save(XmlBuilder builder) {
            builder.BeginElement("ID");
            builder.AddElement<int>("From", this.From);
            builder.AddElement<int>("To", this.To);
            builder.EndElement();
        }

        internal Boolean Load(XmlLoader loader) {
            // Reads straight into the fields, so the setter checks are not applied to loaded
            // values.
            loader.ReadElement<int>("From", out _from);
            loader.ReadElement<int>("To", out _to);

            // For CustomVersion 2 or lower, a pair with From above To is refused by returning
            // false; later versions are accepted as read.
            if (loader.CustomVersion <= 2 && _from > _to) return false;
            
            return true;
        }

        internal static void TryParse(string id, out int from, out int to) {
            from = to = 0;

            if (id == "*") {
                from = 0;
                to = Int32.MaxValue;
                return;
            }

            // The pattern is anchored at both ends, so only a whole string of digits counts;
            // signs, spaces or other characters fall through to the range pattern.
            var result = Regex.Matches(id, @"^[0-9]+$");
            if (result.Count == 1) {
                try {
                    // A digit string beyond Int32.MaxValue, such as "3000000000", overflows here
                    // and is rethrown as the filter overflow exception.
                    from = Convert.ToInt32(id);
                    to = 0;
                } catch (Exception ex) {
                    throw new DWCoreToolsConfigurationFilterIDOverflowException(ex);
                }
            } else {
                // Only two digit runs joined by one hyphen pass, e.g. "12-40"; "", "-5" or "1-2-3"
                // throw the invalid-ID exception.
                result = Regex.Matches(id, @"^[0-9]+\-[0-9]+$");
                if (result.Count != 1) {
                    throw new DWCoreToolsConfigurationFilterIDInvalidException(id);
                }

                try {
                    from = Convert.ToInt32(result[0].Value.Substring(0, result[0].Value.IndexOf("-")));
                } catch (Exception ex) {
                    throw new DWCoreToolsConfigurationFilterIDOverflowException(ex);
                }

                try {
                    to = Convert.ToInt32(result[0].Value.Substring(result[0].Value.IndexOf("-") + 1));
                } catch (Exception ex) {
                    throw new DWCoreToolsConfigurationFilterIDOverflowException(ex);
                }

                // The constructor's setters reject reversed bounds, so "10-3" throws here; "5-0"
                // passes because a To of 0 is allowed, and it then reads as the single value 5.
                new ID(from, to); //for validation of ranges.
            }
        }
    }
}
