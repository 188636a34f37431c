/*
 * Parses an Excel number format into its semicolon-separated sections and formats each value with
 * the first section that accepts it. The constructor splits the format outside quoted text and
 * backslash escapes, builds one ExcelValueFormatRule per section, and gives each a Mode from its
 * position and the section count, in Excel's order: positive, negative, zero, text. ToValue and
 * ToString try the sections in order and fall back to the value's own ToString when none accepts
 * it.
 */
using System;
using System.Collections;
using GemBox.ExcelLite;
using System.Drawing;
using System.Windows.Forms;
using Agora.Common.Base;

namespace Agora.Common.Excel
{
    public class ExcelValueFormatter
    {
        public ExcelValueFormatter(string numberFormat)
        {
            _numberFormat = numberFormat;
            DecodeNumberFormat();
        }
        #region Formats
        #region Variables

        private string _numberFormat = "";
        /// <summary>
        /// Parsed sections in format order; the order decides which section wins in ToValue and
        /// ToString.
        /// </summary>
        private ArrayList _rules = new ArrayList();
        private ExcelFormatType _type = ExcelFormatType.Unknown;
        #endregion

        internal ExcelValueFormatRule this[int index]
        {
            get
            {
                return (ExcelValueFormatRule)_rules[index];
            }
        }

        public ExcelFormatType Type
        {
            get
            {
                return _type;
            }
        }

        #region Private Functions

        private void DecodeNumberFormat()
        {
            int start = 0;
            bool inString = false;
            bool escaped = false;

            if (_numberFormat.IndexOf(";") == -1)
            {
                _rules.Add(new ExcelValueFormatRule(_numberFormat));
            }
            else
            {
                // A ';' splits only outside quotes and when not escaped. A backslash escapes the
                // next character, and a doubled backslash cancels itself. E.g. 0;"a;b" gives two
                // sections.
                for (int c = 0; c < _numberFormat.Length; c++)
                {
                    if (_numberFormat[c] == '"' && !escaped)
                    {
                        inString = !inString;
                    }
                    if (_numberFormat[c] == ';' && !inString && !escaped)
                    {
                        _rules.Add(new ExcelValueFormatRule(_numberFormat.Substring(start, c - start)));
                        start = c + 1;
                    }

                    if (_numberFormat[c] == '\\')
                    {
                        if (escaped)
                        {
                            escaped = false;
                        }
                        else
                        {
                            escaped = true;
                        }
                    }
                    else
                    {
                        escaped = false;
                    }
                }

                // A trailing ';' adds no empty section, and a final section of one character
                // is kept.
                if (start < _numberFormat.Length)
                {
                    _rules.Add(new ExcelValueFormatRule(_numberFormat.Substring(start)));
                }
            }

            if (_rules.Count == 0)
            {
                _rules.Add(new ExcelValueFormatRule(""));
            }

            // Two sections mean >= 0 and the rest; three mean > 0, < 0 and the rest; four add a
            // text section. With five or more no mode is set here, so every section keeps Default.
            // A section with a bracketed comparison stays Defined, because the Mode setter ignores
            // these writes.
            switch (_rules.Count)
            {
                case 1:
                    this[0].Mode = RuleModes.Default;
                    break;
                case 2:
                    this[0].Mode = RuleModes.GreaterThanEqualToZero;
                    this[1].Mode = RuleModes.Default;
                    break;
                case 3:
                    this[0].Mode = RuleModes.GreaterThanZero;
                    this[1].Mode = RuleModes.LessThanZero;
                    this[2].Mode = RuleModes.Default;
                    break;
                case 4:
                    this[0].Mode = RuleModes.GreaterThanZero;
                    this[1].Mode = RuleModes.LessThanZero;
                    this[2].Mode = RuleModes.Default;
                    this[3].Mode = RuleModes.AString;
                    break;
            }

            // The format's type is the type of the first section that is not Unknown.
            for (int i = 0; i < _rules.Count; i++)
            {
                if (_type == ExcelFormatType.Unknown)
                {
                    _type = this[i].Type;
                }
            }
        }

        public int Count
        {
            get
            {
                return _rules.Count;
            }
        }

        /// <summary>
        /// Gets the current number format as a string.
        /// </summary>
        public string NumberFormat
        {
            get
            {
                return _numberFormat;
            }
        }

        #endregion

        #endregion

        /// <summary>
        /// Sections are tried in order, and the first whose Handles accepts the value formats it.
        /// With no match, the plain ToString text comes back without color. A date in a two-section
        /// format therefore uses the second section, since only Default sections accept dates.
        /// </summary>
        public ExcelValue ToValue(object value, int cellWidth, Font font)
        {
            for (int i = 0; i < _rules.Count; i++)
            {
                if (this[i].Handles(value)) //Rule returns true if this rule is applicable for the value passed in
                {
                    return this[i].ToValue(value, cellWidth, font);
                }
            }

            return new ExcelValue(value.ToString());
        }

        /// <summary>
        /// Chooses the section the same way ToValue does, but returns that section's ToString text
        /// with no padding, hiding or color.
        /// </summary>
        public string ToString(object value)
        {
            for (int i = 0; i < _rules.Count; i++)
            {
                if (this[i].Handles(value)) //Rule returns true if this rule is applicable for the value passed in
                {
                    return this[i].ToString(value);
                }
            }

            return value.ToString();
        }

        /// <summary>
        /// Builds a new formatter, and so parses the format again, on every call.
        /// </summary>
        public static string ToString(string numberFormat, object value)
        {
            ExcelValueFormatter vf = new ExcelValueFormatter(numberFormat);

            return vf.ToString(value);
        } //end of ToString
    }
}
