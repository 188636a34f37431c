using System;
using System.Collections.Generic;
using Agora.Common.Base;

namespace Agora.Common.ExcelNumberFormat {
    /// <summary>
    /// Excel Formatter - Intended to Cater For Full Excel Formatting
    /// </summary>
    /// <example>
    /// ExcelValueFormatter format = new ExcelValueFormatter(@"[RED]0.00");
    /// 
    /// string displayValue = format.ToString(-1234.56);
    /// </example>
    public class ExcelValueFormatter {
        // Properties
        private ExcelFormatType _type;
        private ExcelFormatDisplayModes _displayMode = ExcelFormatDisplayModes.Default;
        
        /// <summary>
        /// Gives a format with no section rules, alignment pairs, fill markers or text
        /// placeholders. Each '_' and the character after it are dropped from the bracket-free base
        /// format computed first.
        /// </summary>
        public static string ToSafeFormat(string format) {
            ExcelValueFormatRule format1 = new ExcelValueFormatRule(format, ExcelFormatDisplayModes.Default);
            string str = format1.BaseFormat;
            StringChanger changer = new StringChanger(str);
            System.Text.StringBuilder builder = new System.Text.StringBuilder();
            while (changer.MoveNext()) {
                if (changer.CurrentChar == '_') {
                    if (changer.MoveNext()) {
                        continue;
                    }
                    break;
                }
                builder.Append(changer.CurrentChar);
            }
            str = builder.ToString();
            str = str.Replace("* ", "");
            str = str.Replace("@", "");
            return str;
        }

            /// <summary>
            /// Format and Display the Value
            /// </summary>
            /// <param name="numberFormat">Excel Number Format Custom Type Instance</param>
            /// <param name="value">Value</param>
            /// <returns>Formatted Value</returns>
            /// <example>
            /// string displayValue = ExcelValueFormatter.ToString(@"[RED]#,##0.0_;;#,##0.00;[$-409]h:mm:ss\ AM/PM""", -1234.56);
            /// </example>
            public static string ToString(string numberFormat, object value) {
            // Parses the format on every call; create one formatter and reuse it when formatting
            // many values.
            return new ExcelValueFormatter(numberFormat).ToString(value);
        }
             
        
        // Fields
        private string _numberFormat = "";

        // Collections
        private List<ExcelValueFormatRule> _rules = new List<ExcelValueFormatRule>();
        
        // Constructors
            /// <summary>
            /// Create an Excel Number Format Instance of the specified Number Format
            /// </summary>
            /// <param name="numberFormat">Number Format to parse</param>
            public ExcelValueFormatter(string numberFormat) {
            _numberFormat = numberFormat;
            DecodeNumberFormat();
        }

            /// <summary>
            /// Create an Excel Number Format Instance of the specified Number Format
            /// </summary>
            /// <param name="numberFormat">Number Format to parse</param>
            /// <param name="displayMode">Optimize Formatting for Spread or Tags</param>
            public ExcelValueFormatter(string numberFormat, ExcelFormatDisplayModes displayMode) {
            _numberFormat = numberFormat;
            _displayMode = displayMode;
            DecodeNumberFormat();
        }

        /// <summary>
        /// Format Optimizations To Use
        /// </summary>
        public ExcelFormatDisplayModes DisplayMode {
            get {
                return _displayMode;
            }
        }

        /// <summary>
        /// Type of Format
        /// </summary>
        public ExcelFormatType Type {
            get {
                return _type;
            }
        }

        // Search methods
        private void DecodeNumberFormat() {
            // Splits the format on ';' outside quotes and escapes. Each section becomes one rule,
            // with trailing empty sections included, so "0;" gives two rules.
            int start = 0;
            bool InString = false;
            bool IsEscapedCharacter = false;
            if (_numberFormat.IndexOf(";") == -1) {
                _rules.Add(new ExcelValueFormatRule(_numberFormat, _displayMode));
            } else {
                for (int letterNumber = 0; letterNumber < _numberFormat.Length; letterNumber++) {
                    if (_numberFormat[letterNumber] == '"' && !IsEscapedCharacter) {
                        InString = !InString;
                    }
                    if (_numberFormat[letterNumber] == ';' && !InString && !IsEscapedCharacter) {
                        _rules.Add(new ExcelValueFormatRule(_numberFormat.Substring(start, letterNumber - start), _displayMode));
                        start = letterNumber + 1;
                    }
                    if (_numberFormat[letterNumber] == '\\') {
                        if (IsEscapedCharacter)
                            IsEscapedCharacter = false;
                        else 
                            IsEscapedCharacter = true;
                        // A backslash escapes only the next character; "\\" cancels itself, so a
                        // ';' after it still splits.
                        continue;
                    } 
                    IsEscapedCharacter = false;
                }
                _rules.Add(new ExcelValueFormatRule(_numberFormat.Substring(start), _displayMode));
            }
            // Cannot happen after the split above, which always adds at least one section; kept as
            // a guard so this[0] below is valid.
            if (_rules.Count == 0) _rules.Add(new ExcelValueFormatRule("", _displayMode));
            
            // Excel's positional meaning is applied only where a bracketed condition has not
            // already set a mode. Two sections: non-negative, then the rest. Three: positive,
            // negative, zero. Four: text goes to the fourth. With more than four sections, no
            // modes are assigned.
            switch (_rules.Count) {
                case 1:
                    // A lone section formats signed values itself, since there is no separate
                    // negative section to add the sign.
                    this[0].Mode = RuleModes.Default;
                    this[0].IsSingleRule = true;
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
            
            for (int rule = 0; rule < _rules.Count; rule++) {
                // The formatter type is taken from the first section whose type is not General.
                if (_type == ExcelFormatType.General) _type = this[rule].Type;
            }
        }

        // Collection Interface

            /// <summary>
            /// Number of Defined Format Rules
            /// </summary>
            public int Count {
            get {
                return _rules.Count;
            }
        }


        // Default Property
        internal ExcelValueFormatRule this[int index] {
            get {
                return _rules[index];
            }
        }

        // Standard Properties

            /// <summary>
            /// Excel Number Format
            /// </summary>
            public string NumberFormat {
            get {
                return _numberFormat;
            }
        }

        // Public methods

            /// <summary>
            /// Parse a value
            /// </summary>
            /// <param name="value">Value</param>
            /// <param name="cellWidth">Width of Cell</param>
            /// <param name="font">Cell Font</param>
            /// <returns>ExcelValue</returns>
            public ExcelValue ToValue(object value, int cellWidth, System.Drawing.Font font) {
            // The first section that accepts the value wins, so section order matters when
            // conditions overlap. A value that no section accepts falls back to plain ToString
            // without a colour.
            for (int rule = 0; rule < _rules.Count; rule++) {
                if (this[rule].Handles(value)) {
                    return this[rule].ToValue(value, cellWidth, font);
                }
            }
            return new ExcelValue(value.ToString());
        }

            /// <summary>
            /// Return an ExcelValue for the proposed value
            /// </summary>
            /// <param name="value">Value to display</param>
            /// <param name="cellWidth">Width of the Cell to support Padding</param>
            /// <param name="font">Font for character measurement of Padding Area</param>
            /// <returns>The Formatted Value</returns>
            public ExcelValue ToValue(double value, int cellWidth, System.Drawing.Font font) {
            for (int rule = 0; rule < _rules.Count; rule++) {
                if (this[rule].Handles(value)) {
                    return this[rule].ToValue(value, cellWidth, font);
                }
            }
            return new ExcelValue(value.ToString());
        }

            /// <summary>
            /// Format and Display the Value
            /// </summary>
            /// <param name="value">Value</param>
            /// <returns>Formatted Value</returns>
            public string ToString(object value) {
            for (int rule = 0; rule < _rules.Count; rule++) {
                if (this[rule].Handles(value)) {
                    return this[rule].ToString(value);
                }
            }
            return value.ToString();
        }
    }
}
