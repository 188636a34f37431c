/*
 * Formats one value with one semicolon-separated section of an Excel-style number format. The
 * constructor strips the bracketed rules out of the section and decodes each one into a condition,
 * a colour or a special insert. It also works out the format type and, when there is a single '/',
 * the fraction parts. The owning formatter then sets Mode and IsSingleRule, asks Handles which
 * section takes a value, and calls ToValue or ToString. ToValue rebuilds the shared _format field
 * from the base format on each call and passes it through special-rule insertion, '?' adjustment,
 * date fixes, the typed ToString overloads, padding and alignment markup.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Agora.Common.Base;

namespace Agora.Common.ExcelNumberFormat
{
    /// <summary>
    /// Everything except _format, Mode and IsSingleRule is settled by the constructor. _format is
    /// overwritten by every ToValue call and is read as the format by the ToString overloads.
    /// </summary>
    internal class ExcelValueFormatRule
    {												

        #region Enumerators
	
        /// <summary>
        /// The operator of a bracketed condition such as [&gt;=100]. Handles(double) uses it to
        /// compare the value with _checkValue, but only when Mode is Defined.
        /// </summary>
        private enum Comparators
        {
            LessThanEqualTo,
            LessThan,
            EqualTo,
            GreaterThan,			
            GreaterThanEqualTo,
            NotEqualTo
        }
		
        #endregion

        #region Fields

        private Comparators _checkComparator = Comparators.EqualTo;
        /// <summary>
        /// Only whole numbers are accepted, because DecodeRule reads the condition with int.Parse.
        /// Text such as "&gt;1.5" throws after the comparator has already changed, so _mode is not
        /// set to Defined and the condition has no effect.
        /// </summary>
        private int _checkValue = 0;
        /// <summary>
        /// Color.Empty means that no colour bracket was decoded. ToValue attaches a colour only
        /// when this differs from it.
        /// </summary>
        private Color _checkColor = Color.Empty;
        /// <summary>
        /// Shared by every instance. It is created on first use in InsertPadding from a new Button
        /// and kept for all later measurements.
        /// </summary>
        private static Graphics _messageGraphics = null;
        private bool _isSpecialRule = false;
        /// <summary>
        /// InsertSpecialRule splits the format at this index. The index stays valid because ToValue
        /// resets _format to _baseFormat before the insert.
        /// </summary>
        private int _specialRuleLocation = 0;
        private string _specialRule = "";
        private bool _isFraction = false;
        private string _numeratorFormat = "";
        /// <summary>
        /// True when the numerator text has a whole-number part in front of its last placeholder
        /// run. DecodeNumerator then moves that front part into _numeratorFullNumberFormat and
        /// leaves only the run in _numeratorFormat.
        /// </summary>
        private bool _numeratorFormatSplit = false;
        private string _numeratorFullNumberFormat = "";
        private string _denominatorFormat = "";
        /// <summary>
        /// For a fixed denominator this is the number written in the format. Otherwise it is 10
        /// raised to the placeholder count, for example 100 for "??", and ToValue passes it to
        /// Fractions.ToBestFraction. It stays 0 if decoding throws.
        /// </summary>
        private int _denominatorValue = 0;
        private bool _denominatorFixed = false;
        /// <summary>
        /// The working string of one ToValue call. It starts as the base format, is adjusted step
        /// by step and is then replaced by the formatted text. The ToString overloads read it as
        /// their format, which is empty before the first ToValue call.
        /// </summary>
        private string _format = "";
        private string _baseFormat = "";
        private ExcelFormatType _type = ExcelFormatType.General;
        private ExcelFormatDisplayModes _displayMode = ExcelFormatDisplayModes.Default;
        /// <summary>
        /// Decides which values Handles accepts. The formatter sets it from the section's position,
        /// and a bracketed comparison sets it to Defined.
        /// </summary>
        private RuleModes _mode = RuleModes.Default;
        /// <summary>
        /// Set by the formatter when the whole format has one section. In that case the int and
        /// double ToString overloads keep the value's sign instead of formatting its absolute
        /// value.
        /// </summary>
        private bool _isSingleRule = false;

        #endregion

        #region Constructors

        /// <summary>
        /// Decoding runs before _displayMode is stored. DecodeBaseFormat and its helpers do not
        /// read the display mode, so this order does not change the result. The rule, type and
        /// fraction fields are filled as side effects of the call.
        /// </summary>
        public ExcelValueFormatRule(string format, ExcelFormatDisplayModes displayMode)
        {
            _baseFormat = DecodeBaseFormat(format);
            _displayMode = displayMode;
        }
		
        #endregion

        #region Standard Properties

        /// <summary>
        /// The type settled by the constructor's scan. It stays General unless a '#', '?', a date
        /// letter, an am/pm slash, an elapsed-time rule or a '$' rule changes it. The formatter
        /// takes the type of the first section that is not General.
        /// </summary>
        public ExcelFormatType Type
        {
            get
            {
                return _type;
            }
        }

        #endregion

        #region Search methods

        /// <summary>
        /// Returns the section with every [...] rule removed, decoding each rule along the way and
        /// setting _type. For "[Red]#,##0.00", the '[' starts a rule and nothing is copied until
        /// after the ']'. DecodeRule receives "red" with location 0, '#' then sets Number, and the
        /// result is "#,##0.00". If anything throws, the text stripped so far is returned.
        /// </summary>
        private string DecodeBaseFormat(string format)
        {
            string value = "";
            try
            {
                // inRule is true from '[' through the matching ']'. Characters in that span are
                // neither copied nor tested as date letters or fraction bars.
                bool inRule = false;
                bool finishedRule = false;
                int lastStart = 0;
                int numOfFractionFormatters = 0;
                // The index of the first '/' in the stripped text. It equals the slash's own
                // position there, because the slash is appended right after it is seen.
                int fractionFormatterPos = -1;
                StringChanger scFormat = new StringChanger(format);
                while (scFormat.MoveNext())
                {
                    // Escaped and quoted characters are still copied below. They cannot open or
                    // close a rule, count as a fraction bar or change the type.
                    if ((!scFormat.IsEscaped) && (!scFormat.InString))
                    {
                        if (scFormat.CurrentChar == '[')
                        {
                            // A second '[' before a ']' restarts the rule text at the later
                            // bracket.
                            lastStart = scFormat.Index;
                            inRule = true;
                        }
                        if (scFormat.CurrentChar == ']')
                        {
                            if (inRule)
                            {
                                // Clearing inRule is delayed until after the copy step, so the
                                // closing ']' itself is dropped together with the rule text.
                                finishedRule = true;
                                // The location is the length of the stripped text built so far,
                                // which is the position in the base format where the rule is
                                // later reinserted.
                                DecodeRule(format.Substring(lastStart + 1, scFormat.Index - lastStart - 1).ToLower(), value.Length);
                            }
                        }
                        // A '/' outside brackets is a date separator when "am" or "pm" appears
                        // anywhere in the section, in any case. Otherwise it counts as a fraction
                        // bar.
                        if ((scFormat.CurrentChar == '/') && (!inRule))
                        {
                            if (format.ToLower().IndexOf("am") != -1)
                            {
                                _type = ExcelFormatType.Date;
                            }
                            else if (format.ToLower().IndexOf("pm") != -1)
                            {
                                _type = ExcelFormatType.Date;
                            }
                            else
                            {
                                numOfFractionFormatters++;
                                if (fractionFormatterPos == -1)
                                {
                                    // Only the first bar's position is recorded. A second bar
                                    // makes the count 2, and the fraction branch below is then
                                    // skipped.
                                    fractionFormatterPos = value.Length;
                                }
                            }
                        }
                        // '0' does not set Number here. A section such as "0.00" therefore stays
                        // General unless a rule or another character changes it.
                        if ((scFormat.CurrentChar == '?') || (scFormat.CurrentChar == '#'))
                        {
                            _type = ExcelFormatType.Number;
                        }
                        // These letters mark a date even after '#' or '?' has set Number, so the
                        // last matching letter in the scan decides the type. Letters inside
                        // brackets, such as the d of [Red], are rule text and do not count.
                        if (!inRule && ((scFormat.CurrentChar == 'm') || (scFormat.CurrentChar == 'y') || (scFormat.CurrentChar == 'd') ||
                            (scFormat.CurrentChar == 'h') || (scFormat.CurrentChar == 's')))
                        {
                            _type = ExcelFormatType.Date;
                        }
                        if (!inRule && ((scFormat.CurrentChar == 'M') || (scFormat.CurrentChar == 'Y') || (scFormat.CurrentChar == 'D') ||
                            (scFormat.CurrentChar == 'H') || (scFormat.CurrentChar == 'S')))
                        {
                            _type = ExcelFormatType.Date;
                        }
                    }
                    // Everything outside rules is copied, escaped and quoted characters included.
                    // Backslashes and quotes therefore stay in the base format for the later
                    // StringChanger scans.
                    if (!inRule)
                    {
                        value += scFormat.CurrentChar;
                    }
                    if (finishedRule)
                    {
                        finishedRule = false;
                        inRule = false;
                    }
                }
                // A fraction needs exactly one bar and no date type. For "# ?/?" the bar is at
                // index 3, so the numerator text is "# ?" and the denominator text is "?".
                if ((numOfFractionFormatters == 1) && (_type != ExcelFormatType.Date))
                {
                    _isFraction = true;
                    // The stripped text is cut at the bar, and the bar itself belongs to neither
                    // part.
                    _numeratorFormat = value.Substring(0, fractionFormatterPos);
                    _denominatorFormat = value.Substring(fractionFormatterPos + 1);
                    DecodeNumerator(_numeratorFormat);
                    DecodeDenominator(_denominatorFormat);
                }
                return value;
            }
            catch (Exception) { return value; }
        }
		
        /// <summary>
        /// Splits the numerator text into a whole-number format and the digits of the numerator
        /// itself. Walking back from the end, it first finds the last '#', '0' or '?'. It then
        /// stops at the first earlier character that is not one of these, or that is quoted or
        /// escaped. For "# ?" it finds the '?' and stops at the space at index 1. That leaves "#"
        /// as the whole-number format and " ?" as the numerator format.
        /// </summary>
        private void DecodeNumerator(string value)
        {
            try
            {
                StringChanger scNumeratorFormat = new StringChanger(value);
                scNumeratorFormat.MoveToEnd();
                int wholeNumberIndex = -1;
                bool foundFirst = false;
                while (scNumeratorFormat.MoveLast())
                {
                    if (!foundFirst)
                    {
                        if ((!scNumeratorFormat.InString) && (!scNumeratorFormat.IsEscaped) && ((scNumeratorFormat.CurrentChar == '#') || (scNumeratorFormat.CurrentChar == '0') || (scNumeratorFormat.CurrentChar == '?'))) foundFirst = true;
                    }
                    else
                    {
                        // A quoted or escaped character ends the run even when it is a placeholder
                        // character, so literal digits are not taken into the numerator.
                        if ((scNumeratorFormat.InString) || (scNumeratorFormat.IsEscaped)) { wholeNumberIndex = scNumeratorFormat.Index; break; }
                        if ((scNumeratorFormat.CurrentChar != '#') && (scNumeratorFormat.CurrentChar != '0') && (scNumeratorFormat.CurrentChar != '?')) { wholeNumberIndex = scNumeratorFormat.Index; break; }
                    }
                }
                // No split is made in two cases: the text has no placeholder at all, or the
                // placeholder run reaches the start of the text.
                if (foundFirst)
                {
                    if (wholeNumberIndex == -1)
                    {
                        _numeratorFormatSplit = false;
                        return;
                    }
                    else
                    {
                        _numeratorFormatSplit = true;
                        _numeratorFormat = value.Substring(wholeNumberIndex);
                        _numeratorFullNumberFormat = value.Substring(0, wholeNumberIndex);
                        return;
                    }
                }
                else
                {
                    _numeratorFormatSplit = false;
                    return;
                }
            }
            catch (Exception) { _numeratorFormatSplit = false; _numeratorFullNumberFormat = ""; }
        }
		
        /// <summary>
        /// Reads the first run of digits or placeholders in the denominator text. A run that starts
        /// with a digit other than '0' is a fixed denominator, so "16" gives 16. A run that starts
        /// with '0', '?' or '#' gives 10 to the power of its length, so "??" gives 100. Characters
        /// before the run are skipped, and anything after it is ignored.
        /// </summary>
        private void DecodeDenominator(string value)
        {
            try
            {
                StringChanger scDenominatorFormat = new StringChanger(value);
                bool foundFirst = false;
                int numberOfValueDigits = 0;
                string valueBuffer = "";
                while (scDenominatorFormat.MoveNext())
                {
                    if (!foundFirst)
                    {
                        if ((!scDenominatorFormat.InString) && (!scDenominatorFormat.IsEscaped))
                        {
                            if (scDenominatorFormat.IsNumeric)
                            {
                                foundFirst = true;
                                if (scDenominatorFormat.CurrentChar == '0')
                                {
                                    _denominatorFixed = false;
                                    numberOfValueDigits++;
                                }
                                else
                                {
                                    _denominatorFixed = true;
                                    valueBuffer += scDenominatorFormat.CurrentChar;
                                }
                            }
                            else
                            {
                                if ((scDenominatorFormat.CurrentChar == '?') || (scDenominatorFormat.CurrentChar == '#'))
                                {
                                    foundFirst = true;
                                    _denominatorFixed = false;
                                    numberOfValueDigits++;
                                }
                            }
                        }
                    }
                    else
                    {
                        if (_denominatorFixed)
                        {
                            // In a fixed run only further digits extend the number. Any other
                            // character ends the run, and the buffer is parsed.
                            if (scDenominatorFormat.IsNumeric)
                            {
                                valueBuffer += scDenominatorFormat.CurrentChar;
                                continue;
                            }
                            else
                            {
                                _denominatorValue = int.Parse(valueBuffer);
                                foundFirst = false;
                                break;
                            }
                        }
                        else
                        {
                            // In a placeholder run '0' counts like '?' and '#'. Any other
                            // character, a nonzero digit included, ends the run.
                            if ((scDenominatorFormat.CurrentChar == '?') || (scDenominatorFormat.CurrentChar == '#') || (scDenominatorFormat.CurrentChar == '0'))
                            {
                                numberOfValueDigits++;
                            }
                            else
                            {
                                _denominatorValue = (int)(Math.Pow(10d, (double)numberOfValueDigits));
                                foundFirst = false;
                                break;
                            }
                        }
                    }
                }
                // The text ended while still inside the run, so the value is computed here instead
                // of inside the loop.
                if (foundFirst)
                {
                    if (_denominatorFixed)
                    {
                        // A digit run too long for an int makes int.Parse throw. The empty catch
                        // then leaves _denominatorValue at 0.
                        _denominatorValue = int.Parse(valueBuffer);
                    }
                    else
                    {
                        _denominatorValue = (int)(Math.Pow(10d, (double)numberOfValueDigits));
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Turns each '_x' alignment pair into markup. In Default mode the underscore is dropped,
        /// the character after it is kept, and a run of consecutive pairs is wrapped once in
        /// "&lt;M:V&gt;" and "&lt;/M:V&gt;". In Spread mode the whole pair is dropped. In any other
        /// mode only the underscore is dropped. For "0_)", Default gives
        /// "0&lt;M:V&gt;)&lt;/M:V&gt;" and Spread gives "0".
        /// </summary>
        private string HideCharacters(string format)
        {
            bool InString = false;
            bool IsEscapedCharacter = false;
            bool process = false;
            bool foundFirstAligner = false;
            bool IsPaddingCharacter = false;

            string result = "";

            for (int letterNumber = 0; letterNumber < format.Length; letterNumber++)
            {
                process = true;
                if (format[letterNumber] == '"' && !IsEscapedCharacter)
                {
                    InString = !InString;
                }
                // IsPaddingCharacter flips on each underscore. In "__" the second underscore is
                // therefore the aligned character of the first, and it is kept as text instead of
                // starting a new pair.
                if (format[letterNumber] == '_')
                {
                    if (IsPaddingCharacter)
                    {
                        IsPaddingCharacter = false;
                    }
                    else
                    {
                        IsPaddingCharacter = true;
                    }
                    process = false;
                    
                    // Only the first underscore of a run opens the marker. Later pairs in the same
                    // run, as in "_._.", stay inside it, so that run becomes "<M:V>..</M:V>".
                    if (!foundFirstAligner)
                    {
                        if (_displayMode == ExcelFormatDisplayModes.Default)
                        {
                            result = result + "<M:V>";
                        }
                    }
                    else
                    {
                        if (!IsPaddingCharacter)
                        {
                            process = true;
                        }
                    }
                    foundFirstAligner = true;
                }
                else
                {
                    IsPaddingCharacter = false;
                }
                if (format[letterNumber] == '\\')
                {
                    if (IsEscapedCharacter) IsEscapedCharacter = false; else IsEscapedCharacter = true;
                }
                else
                {
                    IsEscapedCharacter = false;
                }
                if (process)
                {
                    if (_displayMode != ExcelFormatDisplayModes.Spread || !foundFirstAligner) result = result + format[letterNumber];
                    // The run ends when the kept character is the last one or is not followed by
                    // another underscore. The marker is closed at that point.
                    if (foundFirstAligner)
                    {										
                        if (letterNumber != format.Length - 1)
                        {
                            if (format[letterNumber + 1] != '_') foundFirstAligner = false;
                        }
                        else
                        {
                            foundFirstAligner = false;
                        }
                        if (!foundFirstAligner)
                        {
                            if (_displayMode == ExcelFormatDisplayModes.Default)
                            {
                                result = result + "</M:V>";
                            }
                        }
                    }
                }
											
            }
			
            // A trailing lone underscore leaves a run open, which is closed here. For "0_" the
            // result is "0<M:V></M:V>".
            if (foundFirstAligner)
            {
                if (_displayMode == ExcelFormatDisplayModes.Default)
                {
                    result = result + "</M:V>";
                }
                foundFirstAligner = false;
            }

            return result;
        }

        /// <summary>
        /// Decodes one lower-cased bracket text. Where prefixes overlap, comparisons are tested
        /// longest first: "&gt;=" is excluded from the "&gt;" test, and "&lt;&gt;" is tested before
        /// "&lt;". For "&lt;&gt;0" the comparator becomes NotEqualTo with value 0, and Mode becomes
        /// Defined. Text that is neither a comparison nor a special rule is treated as a colour
        /// name.
        /// </summary>
        private void DecodeRule(string rule, int location)
        {
            try
            {
                if (rule.StartsWith(">") && !rule.StartsWith(">="))
                {
                    _checkComparator = Comparators.GreaterThan;
                    _checkValue = int.Parse(rule.Substring(1));
                    _mode = RuleModes.Defined;
                    return;
                }

                if (rule.StartsWith(">="))
                {
                    _checkComparator = Comparators.GreaterThanEqualTo;
                    _checkValue = int.Parse(rule.Substring(2));
                    _mode = RuleModes.Defined;
                    return;
                }

                if (rule.StartsWith("<>"))
                {
                    _checkComparator = Comparators.NotEqualTo;
                    _checkValue = int.Parse(rule.Substring(2));
                    _mode = RuleModes.Defined;
                    return;
                }

                if (rule.StartsWith("<") && !rule.StartsWith("<="))
                {
                    _checkComparator = Comparators.LessThan;
                    _checkValue = int.Parse(rule.Substring(1));
                    _mode = RuleModes.Defined;
                    return;
                }

                if (rule.StartsWith("<="))
                {
                    _checkComparator = Comparators.LessThanEqualTo;
                    _checkValue = int.Parse(rule.Substring(2));
                    _mode = RuleModes.Defined;
                    return;
                }

                if (rule.StartsWith("="))
                {
                    _checkComparator = Comparators.EqualTo;
                    _checkValue = int.Parse(rule.Substring(1));
                    _mode = RuleModes.Defined;
                    return;
                }

                // A text made only of 's', 'h' or 'm', as in "hh", is an elapsed-time rule. An
                // empty bracket pair "[]" passes all three tests and becomes an empty special
                // rule.
                if (rule.Replace("s", "").Length == 0)
                {
                    _isSpecialRule = true;
                    _type = ExcelFormatType.Date;
                }

                if (rule.Replace("h", "").Length == 0)
                {
                    _type = ExcelFormatType.Date;
                    _isSpecialRule = true;
                }

                if (rule.Replace("m", "").Length == 0)
                {
                    _type = ExcelFormatType.Date;
                    _isSpecialRule = true;
                }

                // Text that starts with "$-" is a locale rule for dates. Any other "$" text keeps
                // only the part between '$' and the first '-', so "$x-1" becomes "x" and is later
                // inserted as literal text. Without a '-' the Substring length is negative and
                // throws. That leaves _isSpecialRule set but the rule text and its location unset.
                if (rule.StartsWith("$"))
                {
                    _isSpecialRule = true;
                    if (rule.StartsWith("$-"))
                    {
                        _type = ExcelFormatType.Date;
                    }
                    else
                    {
                        _type = ExcelFormatType.Number;
                        rule = rule.Substring(1, rule.IndexOf("-") - 1);
                    }
                }				

                // A special rule keeps its text and its position in the stripped text for
                // InsertSpecialRule and DecodeSpecialDateRule. Any other text goes to
                // Color.FromName.
                if (_isSpecialRule)
                {
                    _specialRuleLocation = location;
                    _specialRule = rule;
                }
                else
                {                   
                    _checkColor = Color.FromName(rule);
                }

                return;

            }
            catch (Exception)
            {
            }
        }

        #endregion

        #region Public Properties

        /// <summary>
        /// Set by the formatter for a single-section format and read by the int and double ToString
        /// overloads.
        /// </summary>
        public bool IsSingleRule
        {
            get
            {
                return _isSingleRule;
            }
            set
            {
                _isSingleRule = value;
            }
        }

        public RuleModes Mode
        {
            get
            {
                return _mode;
            }
            set
            {
                // A Defined mode is never replaced. A section such as "[>100]0" therefore keeps
                // its own condition, even though the formatter also assigns it a position-based
                // mode.
                if (_mode != RuleModes.Defined)
                {
                    _mode = value;
                }
            }
        }

        /// <summary>
        /// After a ToValue call this holds that call's output text, not a format.
        /// </summary>
        public string Format
        {
            get
            {
                return _format;
            }
        }

        /// <summary>
        /// The section with its bracket rules removed. The formatter's ToSafeFormat builds on it.
        /// </summary>
        public string BaseFormat
        {
            get
            {
                return _baseFormat;
            }
        }

        #endregion

        #region Public methods

        /// <summary>
        /// Dispatches on the exact runtime type. An int is passed on as an int, which widens to
        /// double and reaches Handles(double). Types such as long or decimal are not handled, and a
        /// null value throws on GetType.
        /// </summary>
        public bool Handles(object value)
        {
            if (value.GetType() == typeof(string)) return Handles((string)value);
            if (value.GetType() == typeof(int)) return Handles((int)value);
            if (value.GetType() == typeof(double)) return Handles((double)value);
            if (value.GetType() == typeof(int)) return Handles((int)value);
            if (value.GetType() == typeof(DateTime)) return Handles((DateTime)value);
            return false;
        }

        /// <summary>
        /// With four sections only the fourth is AString. Text is handled by no other section, and
        /// the formatter then falls back to the value's own ToString.
        /// </summary>
        public bool Handles(string value)
        {
            return (_mode == RuleModes.AString);
        }

        /// <summary>
        /// Dates go to the Default section. That is the only section of a single-section format,
        /// the second of two, or the third of three or four, unless a bracket condition made that
        /// section Defined.
        /// </summary>
        public bool Handles(DateTime value)
        {
            return (_mode == RuleModes.Default);
        }

        /// <summary>
        /// With three sections, 0 fails GreaterThanZero and LessThanZero and lands in the third,
        /// Default section. With two sections, 0 goes to the first through GreaterThanEqualToZero.
        /// In Defined mode the value is compared with the integer _checkValue, so [&gt;=100] takes
        /// 100.0 and above.
        /// </summary>
        public bool Handles(double value)
        {
            switch (_mode)
            {
                case (RuleModes.LessThanZero):
                    return value < 0;

                case (RuleModes.GreaterThanEqualToZero):
                    return value >= 0;

                case (RuleModes.GreaterThanZero):
                    return value > 0;

                case (RuleModes.Default):
                    return true;

                case (RuleModes.AString):
                    return false;

                case (RuleModes.Defined):
                    switch (_checkComparator)
                    {
                        case (Comparators.EqualTo):
                            return value == _checkValue;
						
                        case (Comparators.GreaterThan):
                            return value > _checkValue;
						
                        case (Comparators.GreaterThanEqualTo):
                            return value >= _checkValue;
						
                        case (Comparators.LessThan):
                            return value < _checkValue;
						
                        case (Comparators.LessThanEqualTo):
                            return value <= _checkValue;
						
                        case (Comparators.NotEqualTo):
                            return value != _checkValue;
                    }
                    break;
            }
            return false;
        }

        /// <summary>
        /// Turns into '#' the '?' placeholders that the value's digits will fill, and leaves the
        /// rest for ToValue to show as aligned blanks. Digits are counted from the value's text:
        /// the length of an int's ToString, sign included, or the parts of a double's text around
        /// '.'. For "???.??" and 12.5 there are two whole digits and one decimal digit, the point
        /// is at index 3, and the result is "?##.#?".
        /// </summary>
        private string AdjustFormat(string format, object value)
        {
            try
            {
                string newformat = format;
				
                if (format.IndexOf("?") == -1) return format;

                bool isDouble = false;
                int numberOfWholePlaces = 0;
                int numberOfDecimalPlaces = 0;
                int firstDecimalPlace = -1;

                if (value.GetType() == typeof(int))
                {
                    isDouble = false;
                    numberOfWholePlaces = ((int)value).ToString().Length;
                }
                else if (value.GetType() == typeof(double))
                {
                    isDouble = true;
                    string doubleValue = ((double)value).ToString();
                    // In a culture whose decimal separator is not '.', no '.' is found. The whole
                    // text, separator included, then counts as whole digits.
                    if (doubleValue.IndexOf('.') == -1)
                    {
                        numberOfWholePlaces = doubleValue.Length;
                        numberOfDecimalPlaces = 0;
                    }
                    else
                    {
                        numberOfWholePlaces = doubleValue.IndexOf('.');

                        numberOfDecimalPlaces = doubleValue.Length - numberOfWholePlaces - 1;
                    }
                }
                else if (value.GetType() == typeof(string))
                {
                    isDouble = false;
                }

				
                if (numberOfWholePlaces > 0)
                {
                    if (isDouble)
                    {
                        firstDecimalPlace = FindFirstDecimalPlace(newformat);
                    }

                    StringChanger scNewFormat = new StringChanger(newformat);
                    // With no decimal point, the scan runs back from the end, converting '?' and
                    // counting '#', until the value's digit count is reached. For "???" and the
                    // int 7 the result is "??#".
                    if (firstDecimalPlace == -1)
                    {
                        scNewFormat.MoveToEnd();
                        int numberOfWholePlacesFormat = 0;
                        while (scNewFormat.MoveLast())
                        {
                            if ((!scNewFormat.IsEscaped) && (!scNewFormat.InString))
                            {
                                if (scNewFormat.CurrentChar == '?')
                                {
                                    scNewFormat.ReplaceCurrent('#');
                                    numberOfWholePlacesFormat++;
                                }
                                else
                                {
                                    if (scNewFormat.CurrentChar == '#')
                                    {
                                        numberOfWholePlacesFormat++;
                                    }
                                }
                            }
                            if (numberOfWholePlacesFormat == numberOfWholePlaces) break;
                        }
                    }
                    else
                    {
                        // Whole digits are matched leftward from the decimal point and decimal
                        // digits rightward from it. Each search stops early when it runs out of
                        // '?'.
                        scNewFormat.MoveTo(firstDecimalPlace);
                        for (int wholePlace = 0; wholePlace < numberOfWholePlaces; wholePlace++)
                        {
                            if (!scNewFormat.FindLast('?')) break;
                            scNewFormat.ReplaceCurrent('#');
                        }
                        scNewFormat.MoveTo(firstDecimalPlace);
                        for (int decimalPlace = 0; decimalPlace < numberOfDecimalPlaces; decimalPlace++)
                        {
                            if (!scNewFormat.FindNext('?')) break;
                            scNewFormat.ReplaceCurrent('#');
                        }

                    }
                    newformat = scNewFormat.ToString();
                }
                else
                {
                    // With no whole digits, as for a string or DateTime value, every active '?' is
                    // deleted outright and leaves no blank.
                    return ReplaceValidChars(newformat, '?', "");
                }

				
                return newformat;
            }
            catch (Exception)
            {
                return format;
            }
        }

        /// <summary>
        /// Replaces every matching character that is outside quotes and escapes. After a removal
        /// the cursor steps back one, so the character that slid into the removed slot is examined
        /// next. Without that step, the second of two adjacent matches would be skipped.
        /// </summary>
        private string ReplaceValidChars(string format, char oldChar, string replaceBuffer)
        {
            if (format.IndexOf(oldChar) == -1) return format;
            StringChanger scResult = new StringChanger(format);
            while (scResult.MoveNext())
            {
                if (scResult.CurrentChar == oldChar && !scResult.IsEscaped && !scResult.InString)
                {					
                    scResult.ReplaceCurrent(replaceBuffer);
                    if (replaceBuffer.Length ==0)
                    {
                        scResult.MoveLast();
                    }
                }
            }
            return scResult.ToString();
        }

        /// <summary>
        /// The IndexOf test is only a quick exit, and the index returned comes from
        /// StringChanger.Find. A result of -1 sends AdjustFormat down its integer path.
        /// </summary>
        private int FindFirstDecimalPlace(string format)
        {
            if (format.IndexOf(".") == -1) return -1;
            StringChanger scFormat = new StringChanger(format);
            if (scFormat.Find('.')) return scFormat.Index;
            return -1;
        }

        /// <summary>
        /// 'M' and 'H' are left alone because in .NET they differ from 'm' and 'h': month versus
        /// minute, and 24-hour versus 12-hour hour. FixExcelAMPM runs earlier and may already have
        /// produced 'H'.
        /// </summary>
        private string FixExcelUpperCaseYDSFormatting(string format)
        {
            return format.Replace('Y', 'y').Replace('D', 'd').Replace('S', 's');
        }

        /// <summary>
        /// Decides for each run of 'm' whether it means minutes ('m') or months ('M'). Decisions
        /// are made on a lower-case copy, and edits go to the original at the same indexes, which
        /// works because changing case keeps the length. Runs of three or more are months. A
        /// shorter run is minutes after an 'h' or 's'; otherwise the code looks ahead. "mm/dd/yyyy"
        /// becomes "MM/dd/yyyy", while "mm:ss" stays minutes.
        /// </summary>
        private string FixDateFormatting(string format)
        {
            try
            {

                if (format.ToLower().IndexOf("m") == -1) return format;

                // An elapsed-hours rule has already been replaced by its number in the format, so
                // no 'h' is left to mark what follows as time. The rule text seeds the flag
                // instead, so "[h]:mm" keeps minutes.
                bool dateFlag = _isSpecialRule && _specialRule.StartsWith("h");
                int start = -1;
                int length = 0;

                StringChanger scFormat = new StringChanger(format);
                StringChanger scFormatLower = new StringChanger(format.ToLower());

                while (scFormatLower.MoveNext())
                {
                    if ((!scFormatLower.InString) && (!scFormatLower.IsEscaped))
                    {
                        if (scFormatLower.CurrentChar == 'y') dateFlag = false;
                        if (scFormatLower.CurrentChar == 'd') dateFlag = false;
                        if (scFormatLower.CurrentChar == 'h') dateFlag = true;
                        if (scFormatLower.CurrentChar == 's') dateFlag = true;
                        if (scFormatLower.CurrentChar == 'm')
                        {
                            if (start == -1)
                            {
                                start = scFormatLower.Index;
                                length = 1;
                                while (scFormatLower.CanPeekNext)
                                {
                                    if (scFormatLower.PeekNext != 'm') break;
                                    length++;
                                    scFormatLower.MoveNext();
                                }
                                if (length <= 2)
                                {
                                    if (dateFlag)
                                    {
                                        for (int x = start; x <= scFormatLower.Index; x++)
                                        {
                                            scFormat.MoveTo(x);
                                            scFormat.ToLower();
                                        }
                                    }
                                    else
                                    {
                                        int increment = 1;
                                        bool found = true;
                                        // The look-ahead stops at the next date letter. Only an
                                        // 's' makes the run minutes; reaching the end without a
                                        // date letter leaves it a month, as in "yyyy mm".
                                        while (scFormatLower.CanPeekAhead(increment))
                                        {
                                            char peeker = scFormatLower.PeekAhead(increment);
                                            if (peeker == 'y') break;
                                            if (peeker == 'd') break;

                                            if (peeker == 's')
                                            {	
                                                found = false;
                                                break;
                                            }

                                            if (peeker == 'h') break;
                                            if (peeker == 'm')	break;
                                            increment++;
                                        }
                                        if (found)
                                        {
                                            for (int x = start; x <= scFormatLower.Index; x++)
                                            {
                                                scFormat.MoveTo(x);
                                                scFormat.ToUpper();
                                            }
                                        }
                                        else
                                        {
                                            for (int x = start; x <= scFormatLower.Index; x++)
                                            {
                                                scFormat.MoveTo(x);
                                                scFormat.ToLower();
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    for (int x = start; x <= scFormatLower.Index; x++)
                                    {
                                        scFormat.MoveTo(x);
                                        scFormat.ToUpper();
                                    }
                                }
                                start = -1;
                            }
                        }
                    }
                }
                return scFormat.ToString();
            }
            catch (Exception)
            {
                return format;
            }
        }

        /// <summary>
        /// For a DateTime with an elapsed-time rule, inserts the whole hours, minutes or seconds
        /// since a fixed base date. The count is truncated by the cast to long and padded to the
        /// rule's letter count, so "hh" becomes the .NET format "00" and 5 hours gives "05". For a
        /// DateTime with any other rule the format is returned unchanged. For any other value the
        /// rule text itself is inserted.
        /// </summary>
        public string InsertSpecialRule(object value, string format)
        {
            if (value.GetType() == typeof(DateTime))
            {
                DateTime baseValue = (DateTime)value;
                // The DateTime's ticks minus the base date's ticks give the elapsed span.
                // TotalHours, TotalMinutes and TotalSeconds therefore count from that base.
                TimeSpan excelValueLength = TimeSpan.FromTicks(baseValue.Ticks);
                TimeSpan difference = excelValueLength.Subtract(TimeSpan.FromTicks(new DateTime(1899, 12, 31).Ticks));
                if (_specialRule.StartsWith("h")) return format.Substring(0, _specialRuleLocation) + ((long)difference.TotalHours).ToString(_specialRule.Replace("h", "0")) + format.Substring(_specialRuleLocation);
                if (_specialRule.StartsWith("m")) return format.Substring(0, _specialRuleLocation) + ((long)difference.TotalMinutes).ToString(_specialRule.Replace("m", "0")) + format.Substring(_specialRuleLocation);
                if (_specialRule.StartsWith("s")) return format.Substring(0, _specialRuleLocation) + ((long)difference.TotalSeconds).ToString(_specialRule.Replace("s", "0")) + format.Substring(_specialRuleLocation);
                return format;
            }
            else
            {
                return format.Substring(0, _specialRuleLocation) + _specialRule + format.Substring(_specialRuleLocation);				
            }
        }

        /// <summary>
        /// Maps Excel-only date codes onto .NET ones: 'e' becomes "yyyy", a run of three or more
        /// 'a' becomes the same number of 'd', and "b1" or "b2" are removed. Any other 'b' becomes
        /// 'm'. The scan skips quoted and escaped text. Any exception returns the previous
        /// _format.
        /// </summary>
        private string FixExcelSpecialDateFormatValues(string value)
        {
            try
            {
                StringChanger scValue = new StringChanger(value);
                int numberOfAs = 0;
                while (scValue.MoveNext())
                {
                    if ((scValue.CurrentChar == 'e') && !scValue.InString && !scValue.IsEscaped)
                    {
                        scValue.ReplaceCurrent("yyyy");
                    }
                    if ((scValue.CurrentChar == 'a') && !scValue.InString && !scValue.IsEscaped)
                    {
                        numberOfAs++;
                    }
                    else
                    {
                        // A run of 'a' has just ended. The cursor moves back over the run and
                        // overwrites each 'a' in turn, so "aaaa" becomes "dddd".
                        if (numberOfAs >= 3)
                        {
                            scValue.MoveTo(scValue.Index - numberOfAs);
                            for (int c = 0; c < numberOfAs; c++)
                            {
                                scValue.ReplaceCurrent('d');
                                scValue.MoveNext();
                            }
                        }
                        numberOfAs = 0;
                    }
                    if (((scValue.CurrentChar == 'b') || (scValue.CurrentChar == 'B')) && !scValue.InString && !scValue.IsEscaped)
                    {
                        if (scValue.CanPeekNext)
                        {
                            if ((scValue.PeekNext == '1') || (scValue.PeekNext == '2'))
                            {
                                // The first removal slides the digit into the cursor's place, so
                                // the second removal deletes the digit. The continue then skips
                                // the 'm' replacement that a lone 'b' gets.
                                scValue.RemoveCurrent();
                                scValue.RemoveCurrent();
                                continue;
                            }
                        }
                        scValue.ReplaceCurrent('m');
                    }
                }
                // A run of 'a' at the very end has no following character to trigger the rewrite
                // inside the loop, so it is handled here.
                if (numberOfAs >= 3)
                {
                    scValue.MoveTo(scValue.ToString().Length - numberOfAs);
                    for (int c = 0; c < numberOfAs; c++)
                    {
                        scValue.ReplaceCurrent('d');
                        scValue.MoveNext();
                    }
                }
                return scValue.ToString();
            }
            catch (Exception)
            {
                return _format;
            }
        }
		
        /// <summary>
        /// "AM/PM" in any case becomes the .NET "tt" designator. A format with no am/pm has its
        /// hour codes turned to 'H', since its hours then run on the 24-hour clock.
        /// </summary>
        private string FixExcelAMPM(string value)
        {
            try
            {
                int start = value.ToLower().IndexOf("am/pm");
                if (start == -1) return ReplaceValidChars(value, 'h', "H");
                // Only the first "am/pm" is replaced. Its case does not matter, because the index
                // comes from a lower-case copy of the same length.
                return value.Substring(0, start) + "tt" + value.Substring(start + 5);
            }
            catch (Exception)
            {
                return _format;
            }
        }

        /// <summary>
        /// Builds the display value. Fractions are assembled from the numerator and denominator
        /// texts. Other values go through special-rule insertion, '?' adjustment and the date fixes
        /// before .NET formats them. Padding, the remaining '?' spacing and the alignment markers
        /// are then applied to non-text values in that order, because padding measures the text
        /// while the underscores are still present.
        /// </summary>
        public ExcelValue ToValue(Object value, int cellWidth, Font font)
        {
            // Each call starts again from the base format, because the previous call left its
            // output text in _format.
            _format = _baseFormat;

            // Only double values use the fraction parts. An int value with a fraction format takes
            // the ordinary path below.
            if (_isFraction && (value.GetType() == typeof(double)))
            {
                string result = "";
                Fraction fract = null;
				
                if (_denominatorFixed)
                {
                    // A fixed denominator such as 16 goes to ToFraction. Otherwise the limit held
                    // in _denominatorValue, such as 100 for "??", goes to ToBestFraction.
                    fract = Fractions.ToFraction((double)value, _denominatorValue);
                }
                else
                {
                    fract = Fractions.ToBestFraction((double)value, _denominatorValue);
                }

                if (fract.IsDivByZero)
                {
                    // Both special outcomes replace the whole text, so the numerator and
                    // denominator formats are not used.
                    _format = "DIV/0";
                }
                else if (fract.IsZero)
                {
                    _format = "0";
                }
                else
                {
                    _format = _numeratorFormat;
                    // A mixed number is built only when the numerator text has its own
                    // whole-number part. Otherwise the numerator carries the whole value.
                    if (fract.IsGreaterThanOne && _numeratorFormatSplit)
                    {
                        _format = AdjustFormat(_numeratorFullNumberFormat, (int)(fract.Numerator / fract.Denominator));
                        // ToString reads _format, so the adjusted whole-number format set on the
                        // line above formats the whole part. That text followed by the numerator
                        // format then becomes the next format.
                        _format = ToString((double)(fract.Numerator / fract.Denominator)) + _numeratorFormat;
                        // The remainder stays as the numerator: for 11/4 it becomes 11 % 4 = 3.
                        fract.Numerator = (fract.Numerator % fract.Denominator);
                    }
                    _format = AdjustFormat(_format, (int)fract.Numerator);
                    if (fract.Denominator != 1)
                    {
                        // The numerator is formatted with the _format prepared by AdjustFormat
                        // above, and the slash is added as plain text.
                        result = ToString((double)fract.Numerator) + "/";
                        _format = _denominatorFormat;
                        _format = AdjustFormat(_format, fract.Denominator);
                        // With _format emptied, ToString formats the denominator with an empty
                        // format string, which .NET treats as its general format.
                        _format = "";
                        result = result + ToString((double)fract.Denominator);
                    }
                    else
                    {
                        // A denominator of 1 shows only the numerator, so a whole result has no
                        // "/1".
                        result = ToString((double)fract.Numerator);
                    }
                    // The assembled text takes the place of the format, and the shared steps after
                    // this branch work on it.
                    _format = result;
                }
            }
            else
            {
                // The special rule goes back in first, because its position is an index into the
                // unchanged base format.
                if (_isSpecialRule)
                {
                    _format = InsertSpecialRule(value, _format);
                }

                _format = AdjustFormat(_format, value);
                // The date fixes run in a fixed order. AM/PM comes first, so the 'h' to 'H' change
                // happens while "am/pm" can still be found. The Excel-only codes follow, then the
                // lowering of Y, D and S. The month or minute choice comes last, because it reads
                // the h, s, y and d letters the earlier steps leave.
                if (value.GetType() == typeof(DateTime))
                {
                    _format = FixExcelAMPM(_format);
                    _format = FixExcelSpecialDateFormatValues(_format);
                    _format = FixExcelUpperCaseYDSFormatting(_format);
                    _format = FixDateFormatting(_format);
                }
                // From here on, _format holds displayed text, not a format. .NET copies '?', '_'
                // and '*' through as literal characters, so the '?' places, fill markers and
                // alignment pairs survive for the steps below.
                _format = ToString(value);
            }
				
				
            // A text value is shown as it is: its own '_' and '?' are not format codes.
            if (value.GetType() != typeof(string))
            {
                _format = InsertPadding(_format, cellWidth, font);
                // Each '?' left by AdjustFormat becomes the pair "_0", a zero that HideCharacters
                // treats as an aligned character. "?12.5?" becomes "_012.5_0".
                _format = ReplaceValidChars(_format, '?', "_0");
			
                // Markup comes last because it consumes the underscores written by InsertPadding
                // and by the line above. In Default mode, "_012.5_0" becomes
                // "<M:V>0</M:V>12.5<M:V>0</M:V>".
                _format = HideCharacters(_format);
            }

			
            string calculatedFormat = _format;

            // A colour is attached only when a bracket named one.
            if (_checkColor != Color.Empty)
            {
                return new ExcelValue(calculatedFormat, _checkColor);
            }
            else
            {
                return new ExcelValue(calculatedFormat);				
            }
        }

        /// <summary>
        /// Replaces the first "* " fill marker outside quotes and escapes with enough "_."
        /// alignment pairs to fill the cell. The text is measured with the pair underscores dropped
        /// and their aligned characters kept. A '.' is then appended until the measured width
        /// exceeds cellWidth, and one fewer pair than the number of dots appended is used. In
        /// Spread mode the marker is simply removed.
        /// </summary>
        private string InsertPadding(string format, int cellWidth, Font font)
        {
            try
            {
                if (format.IndexOf("* ") == -1) return format;
                int placeToInsert = 0;
                int numberOfPaddingCharacters = 0;
                string insertCharacter = "";

                StringChanger scFormat = new StringChanger(format);
                // Only a '*' that is outside quotes and escapes and is followed by a space counts.
                // A '*' followed by any other character is skipped.
                while (scFormat.FindNext('*'))
                {
                    if (!scFormat.IsEscaped && !scFormat.InString && (scFormat.PeekNext == ' '))
                    {
                        placeToInsert = scFormat.Index;
                        break;
                    }
                }
                			
                if (placeToInsert > 0)
                {
                    string sourceString = "";
                    bool isPadding = false;
                    bool isPaddingCharacter = false;
                    scFormat.Reset();
                    while (scFormat.MoveNext())
                    {
                        // The copy keeps the text as it will appear. The first underscore of each
                        // pair is dropped, and an underscore that is itself the aligned character
                        // is kept.
                        isPadding = true;						
                        if (scFormat.CurrentChar == '_' && !scFormat.IsEscaped && !scFormat.InString)
                        {
                            if (isPaddingCharacter) isPaddingCharacter = false;
                            else
                            {
                                isPaddingCharacter = true;
                                isPadding = false;
                            }
                        }
                        else
                        {
                            isPaddingCharacter = false;
                        }
                        if (isPadding)
                        {
                            sourceString += scFormat.CurrentChar;
                        }
                    }
						
                    if (_displayMode == ExcelFormatDisplayModes.Spread)
                    {
                        // insertCharacter is still empty at this point, so Spread mode only
                        // removes the two marker characters.
                        return format.Substring(0, placeToInsert) + insertCharacter + format.Substring(placeToInsert + 2);
                    }

                    // The measuring Graphics is static. The first call creates it from a new
                    // Button, and every later call and instance reuses it.
                    if (_messageGraphics == null)
                    {
                        Button btnMeasure = new Button();
                        _messageGraphics = btnMeasure.CreateGraphics();
                    }
						
                    // For example, suppose the text measures 40, each '.' adds 5 and cellWidth is
                    // 60. Five dots are then needed to pass 60, four are kept, and "* " becomes
                    // "_._._._.".
                    while (_messageGraphics.MeasureString(sourceString, font).Width <= cellWidth)
                    {
                        numberOfPaddingCharacters++;
                        sourceString += ".";
                    }
                    // Dropping the last dot keeps the padded text within the width. When no dot
                    // was added nothing is taken off, so the count never goes below zero.
                    if (numberOfPaddingCharacters > 0) numberOfPaddingCharacters--;
                    for (int i = 0; i < numberOfPaddingCharacters; i++)
                    {
                        insertCharacter += "_.";
                    }

                    return format.Substring(0, placeToInsert) + insertCharacter + format.Substring(placeToInsert + 2);
                }
                else
                {
                    return format;
                }
            }
            catch (Exception)
            {
                return format;
            }
        }

        /// <summary>
        /// Values of other types are shown with their own ToString, and the format is ignored. The
        /// typed overloads read _format as the last ToValue call left it, which is empty before the
        /// first call.
        /// </summary>
        public string ToString(object value)
        {
            if (value.GetType() == typeof(string)) return ToString((string)value);
            if (value.GetType() == typeof(double)) return ToString((double)value);
            if (value.GetType() == typeof(int)) return ToString((int)value);
            if (value.GetType() == typeof(DateTime)) return ToString((DateTime)value);
            return value.ToString();
        }

        public string ToString(string value)
        {
            return value;
        }

        /// <summary>
        /// Works out which culture LCID formats a date under a "$-" rule. For two specific rule
        /// texts it instead sets _format to the current culture's long date or long time pattern
        /// and returns the current LCID. Otherwise the text after the first two characters is read
        /// as hexadecimal, and results at or above a threshold are replaced by a fixed LCID. Text
        /// that fails to parse returns the current LCID.
        /// </summary>
        private int DecodeSpecialDateRule()
        {
            int PreviousCultureInfoLCID = System.Threading.Thread.CurrentThread.CurrentCulture.LCID;
            try
            {
                if (_specialRule == "$-f800")
                {
                    _format = System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongDatePattern;
                    return PreviousCultureInfoLCID;
                }
                else if (_specialRule == "$-f400")
                {
                    _format = System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern;
                    return PreviousCultureInfoLCID;
                }
                else
                {
                    int cultureLCID = Convert.ToInt32(_specialRule.Substring(2), 16);
                    if (cultureLCID >= 50000) return 5121; else return cultureLCID;
                }
            }
            catch (Exception)
            {
                return PreviousCultureInfoLCID;
            }
        }

        /// <summary>
        /// With a special rule, the thread culture is switched to the decoded LCID around the
        /// ToString call and restored afterwards. An LCID that CultureInfo rejects throws from the
        /// constructor before the culture changes.
        /// </summary>
        public string ToString(DateTime value)
        {
            if (_isSpecialRule)
            {
                int PreviousCultureInfoLCID = System.Threading.Thread.CurrentThread.CurrentCulture.LCID;
                int cultureLCID = DecodeSpecialDateRule();
                if (PreviousCultureInfoLCID != cultureLCID) System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo(cultureLCID);
                string result = value.ToString(_format);
                if (System.Threading.Thread.CurrentThread.CurrentCulture.LCID != PreviousCultureInfoLCID) System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo(PreviousCultureInfoLCID);
                return result;
            }
            else
            {
                // A lone "@" text placeholder is not a .NET date format, so the date's default
                // text is used instead.
                if (_format == "@") return value.ToString();
                return value.ToString(_format);
            }
        }

        /// <summary>
        /// '@' is removed because it has no meaning in a .NET number format. In a multi-section
        /// format the absolute value is formatted, so the sign comes only from the chosen section's
        /// own text. Through ToValue with "0;(0)", -5 reaches the second section and gives "(5)".
        /// Math.Abs throws OverflowException for int.MinValue.
        /// </summary>
        public string ToString(int value)
        {
            if (_isSingleRule)
            {
                return "" + value.ToString(_format.Replace("@", ""));
            }
            else
            {
                return "" + Math.Abs(value).ToString(_format.Replace("@", ""));
            }
        }

        /// <summary>
        /// Same handling as the int overload. The result comes from double.ToString under the
        /// current thread culture.
        /// </summary>
        public string ToString(double value)
        {
            if (_isSingleRule)
            {
                return "" + value.ToString(_format.Replace("@", ""));
            }
            else
            {
                return "" + Math.Abs(value).ToString(_format.Replace("@", ""));
            }
        }

        #endregion

    }
}
