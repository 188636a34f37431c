/*
 * Turns one semicolon-separated section of an Excel number format into display text for a single
 * value. The constructor parses the section once. Bracketed parts become a comparison, a color, an
 * elapsed-time rule or a '$' rule, and the rest becomes a base format. A single slash in a
 * non-date section sets up fraction output. ExcelValueFormatter then sets Mode and asks Handles
 * whether the section applies before calling ToValue or ToString. ToValue rebuilds its result on
 * every call in the _format field, which holds first the working format and then, once ToString
 * has run on it, the formatted text that padding and hiding act on.
 */
using System;
using GemBox.ExcelLite;
using Agora.Common.Base;
using System.Drawing;
using System.Windows.Forms;
using System.Threading;
using System.Globalization;

namespace Agora.Common.Excel
{
    internal class ExcelValueFormatRule
    {

        /// <summary>
        /// Operator read from a bracketed condition such as [&gt;=100]; Handles(double) applies it
        /// against _checkValue.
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

        /// <summary>
        /// Decoding happens once, here. Mode is still Default until the owning formatter sets it,
        /// but a bracketed comparison has already made it Defined, and the setter then refuses the
        /// change.
        /// </summary>
        public ExcelValueFormatRule(string format)
        {
            _baseFormat = DecodeBaseFormat(format);
        }

        #region Private Variables
        /// <summary>
        /// Scratch field reused by ToValue. It holds the format being adjusted and, after
        /// ToString(value), the formatted text; the ToString overloads read it as their format.
        /// </summary>
        private string _format = "";
        /// <summary>
        /// Section text with every bracketed part removed; ToValue starts again from it on each
        /// call.
        /// </summary>
        private string _baseFormat = "";
        private RuleModes _mode = RuleModes.Default;
        /// <summary>
        /// Integer operand of a bracketed comparison; doubles are compared against it directly.
        /// </summary>
        private int _checkValue = 0;
        private Comparators _checkComparator = Comparators.EqualTo;
        /// <summary>
        /// Color named in brackets, e.g. [Red] arrives here as "red"; when no color is given it
        /// stays Empty and ToValue attaches none.
        /// </summary>
        private Color _checkColor = Color.Empty;
        /// <summary>
        /// Created on the first padding request and shared by every instance, only to measure text
        /// width.
        /// </summary>
        private static Graphics _messageGraphics;

        /// <summary>
        /// Set for a bracket made only of h, m or s (an elapsed-time code) or for one starting with
        /// '$'. _specialRuleLocation is the base-format length at the bracket, which is where
        /// InsertSpecialRule puts the elapsed count.
        /// </summary>
        private bool _isSpecialRule = false;
        private string _specialRule = "";
        private int _specialRuleLocation = 0;

        /// <summary>
        /// Fraction parts, filled only when the base format has exactly one slash and is not a
        /// date. The numerator format may be split into a whole-number part and the numerator
        /// digits. The denominator is either the fixed number written in the format or a power of
        /// ten passed to Fractions.ToBestFraction.
        /// </summary>
        private bool _isFraction = false;
        private bool _numeratorFormatSplit = false;
        private string _numeratorFormat = "";
        private string _numeratorFullNumberFormat = "";
        private string _denominatorFormat = "";
        private int _denominatorValue = 0;
        private bool _denominatorFixed = false;

        private ExcelFormatType _type = ExcelFormatType.Unknown;

        #endregion

        /// <summary>
        /// Holds the last classification set while decoding, because each later matching character
        /// overwrites it. '?' or '#' means Number; a date letter, an elapsed-time bracket, or a
        /// slash in a section containing am or pm means Date.
        /// </summary>
        public ExcelFormatType Type
        {
            get
            {
                return _type;
            }
        }

        #region Decoding

        /// <summary>
        /// Walks the section once and classifies only characters outside quotes and escapes. Every
        /// bracketed part, brackets included, is dropped from the returned base format, and the
        /// text inside each bracket is handed to DecodeRule.
        /// </summary>
        private string DecodeBaseFormat(string format)
        {
            string baseFormat = "";

            try
            {
                bool inRule = false;
                bool finishedRule = false;
                int start = 0;
                int slashCount = 0;
                int slashLocation = -1;

                StringChanger sc = new StringChanger(format);
                while (sc.MoveNext())
                {
                    if (!sc.IsEscaped && !sc.InString)
                    {
                        // Only the start is recorded here; the '[' itself is not appended, because
                        // inRule is already true at the append step below.
                        if (sc.CurrentChar == '[')
                        {
                            start = sc.Index;
                            inRule = true;
                        }
 
                        if (sc.CurrentChar == ']')
                        {
                            if (inRule)
                            {
                                finishedRule = true;
                                // The rule text is lowercased and passed with the length of the
                                // base format built so far, which InsertSpecialRule later uses as
                                // the insertion point.
                                DecodeRule(format.Substring(start + 1, sc.Index - start - 1).ToLower(), baseFormat.Length);
                            }
                        }
 
                        if (sc.CurrentChar == '/' && !inRule)
                        {

                            // A slash in a section that contains am or pm anywhere, e.g. h:mm
                            // AM/PM, marks a date and is not counted as a fraction bar. The test
                            // reads the whole section, not just the text around this slash.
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
                                // Only the first slash's position in the base format is kept; a
                                // second slash means the section is not treated as a fraction.
                                slashCount++;
                                if (slashLocation == -1)
                                {
                                    slashLocation = baseFormat.Length;
                                }
                            }
                        }
 
                        // '?' and '#' mark a number but '0' does not, so "0.00" stays Unknown
                        // unless another character classifies it.
                        if (sc.CurrentChar == '?' || sc.CurrentChar == '#')
                        {
                            _type = ExcelFormatType.Number;
                        }
 
                        // Letters inside brackets, such as the d of [Red], are rule text and do
                        // not count.
                        if (!inRule && (sc.CurrentChar == 'm' || sc.CurrentChar == 'y' || sc.CurrentChar == 'd' || sc.CurrentChar == 'h' || sc.CurrentChar == 's'))
                        {
                            _type = ExcelFormatType.Date;
                        }
 
                        if (!inRule && (sc.CurrentChar == 'M' || sc.CurrentChar == 'Y' || sc.CurrentChar == 'D' || sc.CurrentChar == 'H' || sc.CurrentChar == 'S'))
                        {
                            _type = ExcelFormatType.Date;
                        }
                    }

                    // Characters inside a bracket never reach baseFormat. finishedRule clears
                    // inRule only after this step, so the closing ']' is dropped too.
                    if (!inRule)
                    {
                        baseFormat += sc.CurrentChar;
                    }

                    if (finishedRule)
                    {
                        finishedRule = false;
                        inRule = false;
                    }
                }

                // Exactly one slash in a non-date section makes a fraction, e.g. "# ?/8" splits
                // into the numerator "# ?" and the denominator "8". A date letter after the slash
                // still prevents this, since the type is checked only after the whole scan.
                if (slashCount == 1 && _type != ExcelFormatType.Date)
                {
                    _isFraction = true;
                    // slashLocation is an index into baseFormat, so bracketed rules before the
                    // slash do not shift it.
                    _numeratorFormat = baseFormat.Substring(0, slashLocation);
                    _denominatorFormat = baseFormat.Substring(slashLocation + 1);

                    DecodeNumerator(_numeratorFormat);
                    DecodeDenominator(_denominatorFormat);
                }
 
                return baseFormat;
            }
            catch (Exception)
            {
                // On any failure, the part of the base format built so far is returned.
                return baseFormat;
            }
        }

        /// <summary>
        /// Scans backwards from the slash side. It skips to the last live '#', '0' or '?', then
        /// extends over the run of those placeholders; the first character before that run marks
        /// the split. E.g. "# ?" gives the numerator format " ?" (from the space on) and the
        /// whole-number format "#".
        /// </summary>
        private void DecodeNumerator(string value)
        {
            try
            {
                StringChanger sc = new StringChanger(value);
                sc.MoveToEnd();

                int numStart = -1;
                bool foundNumerator = false;

                while (sc.MoveLast())
                {
                    if (!foundNumerator)
                    {
                        if (!sc.InString && !sc.IsEscaped)
                        {
                            if (sc.CurrentChar == '#' || sc.CurrentChar == '0' || sc.CurrentChar == '?')
                            {
                                foundNumerator = true;
                            }
                        }
                    }
                    else
                    {
                        if (sc.InString || sc.IsEscaped)
                        {
                            numStart = sc.Index;
                            break;
                        }
                        else
                        {
                            if (sc.CurrentChar != '#' && sc.CurrentChar != '0' && sc.CurrentChar != '?')
                            {
                                numStart = sc.Index;
                                break;
                            }
                        }
                    }
                }

                // If the run reaches the start, there is no whole-number part, and
                // _numeratorFormat keeps the whole numerator text set by DecodeBaseFormat.
                if (foundNumerator)
                {
                    if (numStart == -1)
                    {
                        _numeratorFormatSplit = false;
                    }
                    else
                    {
                        _numeratorFormatSplit = true;
                        _numeratorFormat = value.Substring(numStart);
                        _numeratorFullNumberFormat = value.Substring(0, numStart);
                    }
                }
                else
                {
                    _numeratorFormatSplit = false;
                }
            }
            catch (Exception)
            {
                _numeratorFormatSplit = false;
                _numeratorFullNumberFormat = "";
            }
        }

        /// <summary>
        /// Reads the first number or placeholder run after the slash. A leading non-zero numeric
        /// character makes the denominator fixed, and the run is parsed, e.g. "16" gives 16. A
        /// leading '?', '#' or '0' counts the run and uses 10 to that power, e.g. "??" gives 100. A
        /// parse failure is swallowed and leaves _denominatorValue at 0.
        /// </summary>
        private void DecodeDenominator(string value)
        {
            try
            {
                StringChanger sc = new StringChanger(value);
                bool foundNumerator = false;
                int numLength = 0;
                string number = "";

                while (sc.MoveNext())
                {
                    if (!foundNumerator)
                    {
                        if (!sc.InString && !sc.IsEscaped)
                        {
                            if (sc.IsNumeric)
                            {
                                foundNumerator = true;
                                if (sc.CurrentChar == '0')
                                {
                                    _denominatorFixed = false;
                                    numLength++;
                                }
                                else
                                {
                                    _denominatorFixed = true;
                                    number += sc.CurrentChar;
                                }
                            }
                            else
                            {
                                if (sc.CurrentChar == '?' || sc.CurrentChar == '#')
                                {
                                    foundNumerator = true;
                                    _denominatorFixed = false;
                                    numLength++;
                                }
                            }
                        }
                    }
                    else
                    {
                        if (_denominatorFixed)
                        {
                            if (sc.IsNumeric)
                            {
                                number += sc.CurrentChar;
                            }
                            else
                            {
                                _denominatorValue = int.Parse(number);
                                foundNumerator = false;
                                break;
                            }
                        }
                        else
                        {
                            if (sc.CurrentChar == '?' || sc.CurrentChar == '#' || sc.CurrentChar == '0')
                            {
                                numLength++;
                            }
                            else
                            {
                                _denominatorValue = (int)Math.Pow(10, numLength);
                                foundNumerator = false;
                                break;
                            }
                        }
                    }
                }

                // A run that reaches the end of the text is finished here, because the loop only
                // finalizes a run when a non-member character follows it.
                if (foundNumerator)
                {
                    if (_denominatorFixed)
                    {
                        _denominatorValue = int.Parse(number);
                    }
                    else
                    {
                        _denominatorValue = (int)Math.Pow(10, numLength);
                    }
                }
            }
            catch (Exception)
            {

            }
        }

        /// <summary>
        /// Two-character operators are tested before their one-character prefixes, so "&lt;=5" is
        /// not read as "&lt;" with "=5". The operand must parse as an int; for "&lt;0.5", int.Parse
        /// throws and the catch swallows it, so the comparator is set but the mode stays as it was.
        /// </summary>
        private void DecodeRule(string rule, int location)
        {
            try
            {
                if (rule.StartsWith(">="))
                {
                    _checkComparator = Comparators.GreaterThanEqualTo;
                    _checkValue = int.Parse(rule.Substring(2));
                    _mode = RuleModes.Defined;
                }
                else if (rule.StartsWith(">"))
                {
                    _checkComparator = Comparators.GreaterThan;
                    _checkValue = int.Parse(rule.Substring(1));
                    _mode = RuleModes.Defined;
                }
                else if (rule.StartsWith("<>"))
                {
                    _checkComparator = Comparators.NotEqualTo;
                    _checkValue = int.Parse(rule.Substring(2));
                    _mode = RuleModes.Defined;
                }
                else if (rule.StartsWith("<="))
                {
                    _checkComparator = Comparators.LessThanEqualTo;
                    _checkValue = int.Parse(rule.Substring(2));
                    _mode = RuleModes.Defined;
                }
                else if (rule.StartsWith("<"))
                {
                    _checkComparator = Comparators.LessThan;
                    _checkValue = int.Parse(rule.Substring(1));
                    _mode = RuleModes.Defined;
                }
                else if (rule.StartsWith("="))
                {
                    _checkComparator = Comparators.EqualTo;
                    _checkValue = int.Parse(rule.Substring(1));
                    _mode = RuleModes.Defined;
                }
                else
                {
                    // Bracket text made only of s, h or m letters is an elapsed-time code such as
                    // [h] or [mm]. An empty [] also passes the first test, because removing
                    // nothing leaves length 0.
                    if (rule.Replace("s", "").Length == 0)
                    {
                        _isSpecialRule = true;
                        _type = ExcelFormatType.Date;
                    }
                    else if (rule.Replace("h", "").Length == 0)
                    {
                        _type= ExcelFormatType.Date;
                        _isSpecialRule = true;
                    }
                    else if (rule.Replace("m", "").Length == 0)
                    {
                        _type = ExcelFormatType.Date;
                        _isSpecialRule = true;
                    }
                    else if (rule.StartsWith("$"))
                    {
                        _isSpecialRule = true;
                    }

                    // Special rules keep their text and their base-format position; any other
                    // bracket text is taken as a color name for Color.FromName.
                    if (_isSpecialRule)
                    {
                        _specialRuleLocation = location;
                        _specialRule = rule;
                    }
                    else
                    {
                        _checkColor = Color.FromName(rule);
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        #endregion

        /// <summary>
        /// The setter ignores writes once a bracketed comparison has made the mode Defined, so the
        /// position-based mode from ExcelValueFormatter never replaces an explicit condition.
        /// </summary>
        public RuleModes Mode
        {
            get
            {
                return _mode;
            }
            set
            {
                if (_mode != RuleModes.Defined)
                {
                    _mode = value;
                }
            }
        }

        public string Format
        {
            get
            {
                return _format;
            }
        }

        /// <summary>
        /// Dispatches on the exact runtime type. An int is widened and handled by Handles(double);
        /// other types, such as long or decimal, are not handled. A null value throws at GetType.
        /// </summary>
        public bool Handles(object value)
        {
            if (value.GetType() == typeof(string))
            {
                return this.Handles((string)value);
            }
            else if (value.GetType() == typeof(int))
            {
                return this.Handles((int)value);
            }
            else if (value.GetType() == typeof(double))
            {
                return this.Handles((double)value);
            }
            else if (value.GetType() == typeof(DateTime))
            {
                return this.Handles((DateTime)value);
            }

            return false;
        }

        /// <summary>
        /// Text matches only the fourth section of a four-section format, which is the only place
        /// AString is assigned.
        /// </summary>
        public bool Handles(string value)
        {
            return _mode == RuleModes.AString;
        }

        /// <summary>
        /// Dates match only a Default section. With two or three sections a date therefore falls to
        /// the last one, and a section with a bracketed comparison never takes dates.
        /// </summary>
        public bool Handles(DateTime value)
        {
            return _mode == RuleModes.Default;
        }

        /// <summary>
        /// The sign modes follow Excel's section order: positive, negative, zero, text. In Defined
        /// mode the value is compared with the integer operand, e.g. [&gt;=100] accepts 150.0 and
        /// rejects 99.5. An unmatched comparator falls through to false.
        /// </summary>
        public bool Handles(double value)
        {
            switch (_mode)
            {
                case RuleModes.LessThanZero:
                    return value < 0;
                case RuleModes.GreaterThanEqualToZero:
                    return value >= 0;
                case RuleModes.GreaterThanZero:
                    return value > 0;
                case RuleModes.Default:
                    return true;
                case RuleModes.AString:
                    return false;
                case RuleModes.Defined:
                    switch (_checkComparator)
                    {
                        case Comparators.EqualTo:
                            return value == _checkValue;
                        case Comparators.GreaterThan:
                            return value > _checkValue;
                        case Comparators.GreaterThanEqualTo:
                            return value >= _checkValue;
                        case Comparators.LessThan:
                            return value < _checkValue;
                        case Comparators.LessThanEqualTo:
                            return value <= _checkValue;
                        case Comparators.NotEqualTo:
                            return value != _checkValue;
                    }
                    break;
            }

            return false;
        }

        #region Format Ajustments
        /// <summary>
        /// Turns just enough '?' placeholders into '#' to hold the value's digits, so those digits
        /// print; the remaining '?' later become hidden zeros in ToValue. The digit counts come
        /// from the value's ToString. E.g. the format "???" with 42 gives length 2 and becomes
        /// "?##".
        /// </summary>
        private string AdjustFormat(string format, object value)
        {
            try
            {
                string result = format;

                if (format.IndexOf("?") == -1)
                {
                    return format;
                }

                bool isDouble = false;
                int length = 0;
                int decimals = 0;
                int decimalPlace = -1;

                // For a negative int the minus sign also counts toward length.
                if (value.GetType() == typeof(int))
                {
                    isDouble = false;

                    length = value.ToString().Length;
                }
                else if (value.GetType() == typeof(double))
                {
                    isDouble = true;
                    string valueString = value.ToString();

                    // A double whose text has no '.' counts all its characters as integer digits.
                    // This covers whole numbers and cultures whose decimal separator is not '.'.
                    if (valueString.IndexOf('.') == -1)
                    {
                        length = valueString.Length;
                        decimals = 0;
                    }
                    else
                    {
                        length = valueString.IndexOf('.');
                        decimals = valueString.Length - length - 1;
                    }
                }

                // Values other than int and double leave length at 0, and every live '?' is
                // removed instead.
                if (length > 0)
                {
                    if (isDouble == true)
                    {
                        decimalPlace = FindFirstDecimalPlace(result);
                    }

                    StringChanger sc = new StringChanger(result);

                    // With no decimal point in the format, or for an int, '?' and '#' are counted
                    // from the right. Each '?' passed becomes '#' until length placeholders are
                    // covered.
                    if (decimalPlace == -1)
                    {
                        sc.MoveToEnd();

                        int actLength = 0;
                        while (sc.MoveLast())
                        {
                            if (!sc.IsEscaped && !sc.InString)
                            {
                                if (sc.CurrentChar == '?')
                                {
                                    sc.ReplaceCurrent('#');
                                    actLength++;
                                }
                                else if (sc.CurrentChar == '#')
                                {
                                    actLength++;
                                }
                            }

                            if (actLength == length)
                            {
                                break;
                            }
                        }
                    }
                    else
                    {
                        // With a decimal point, '?' are converted outward from it: length of them
                        // to the left, nearest first, and decimals of them to the right. E.g.
                        // "???.???" with 3.5 becomes "??#.#??".
                        sc.MoveTo(decimalPlace);

                        int c;
                        for (c = 0; c < length; c++)
                        {
                            if (!sc.FindLast('?'))
                            {
                                break;
                            }
                            sc.ReplaceCurrent('#');
                        }

                        sc.MoveTo(decimalPlace);
                        for (c = 0; c < decimals; c++)
                        {
                            if (!sc.FindNext('?'))
                            {
                                break;
                            }
                            sc.ReplaceCurrent('#');
                        }
                    }

                    result = sc.ToString();
                }
                else
                {
                    return ReplaceValidChars(result, '?', "");
                }

                return result;
            }
            catch (Exception)
            {
                return format;
            }
        }

        /// <summary>
        /// Replaces each occurrence outside quotes and escapes with replaceBuffer, which may be
        /// empty or longer than one character.
        /// </summary>
        private string ReplaceValidChars(string format, char oldChar, string replaceBuffer)
        {
            if (format.IndexOf(oldChar) == -1)
            {
                return format;
            }

            StringChanger sc = new StringChanger(format);

            while (sc.MoveNext())
            {
                if (sc.CurrentChar == oldChar)
                {
                    if (!sc.IsEscaped && !sc.InString)
                    {
                        sc.ReplaceCurrent(replaceBuffer);
                    }
                }
            }

            return sc.ToString();
        }

        /// <summary>
        /// The plain IndexOf test is only a shortcut. The result is the index StringChanger.Find
        /// reports, or -1.
        /// </summary>
        private int FindFirstDecimalPlace(string format)
        {
            if (format.IndexOf(".") == -1)
            {
                return -1;
            }

            StringChanger sc = new StringChanger(format);
            if (sc.Find('.'))
            {
                return sc.Index;
            }

            return -1;
        }

        /// <summary>
        /// Excel writes both months and minutes as m, while .NET needs M for months, so each m run
        /// is recased by context. Runs of three or more become uppercase. A run of one or two is
        /// lowercase (minutes) after h or s; otherwise it is uppercase unless an s comes before the
        /// next y, d, h or m. E.g. "d/m/yy" becomes "d/M/yy" and "mm:ss" stays as it is. isMinutes
        /// starts true after an elapsed-hours rule, so "[h]:mm" keeps minutes.
        /// </summary>
        private string FixDateFormatting(string format)
        {
            try
            {
                if (format.ToLower().IndexOf("m") == -1)
                {
                    return format;
                }

                bool isMinutes = _isSpecialRule && _specialRule.StartsWith("h");
                int mStart = -1;
                int count = 0;

                StringChanger sc = new StringChanger(format);
                // The lowercase copy drives the scan so that upper- and lowercase codes are
                // treated alike, while the edits go to the original-case copy at the same indexes.
                StringChanger lsc = new StringChanger(format.ToLower());

                while (lsc.MoveNext())
                {
                    if (!lsc.InString && !lsc.IsEscaped)
                    {
                        if (lsc.CurrentChar == 'y')
                        {
                            isMinutes = false;
                        }
                        if (lsc.CurrentChar == 'd')
                        {
                            isMinutes = false;
                        }
                        if (lsc.CurrentChar == 'h')
                        {
                            isMinutes = true;
                        }
                        if (lsc.CurrentChar == 's')
                        {
                            isMinutes = true;
                        }

                        if (lsc.CurrentChar == 'm')
                        {
                            if (mStart == -1)
                            {
                                mStart = lsc.Index;
                                count = 1;
                                while (lsc.CanPeekNext)
                                {
                                    if (lsc.PeekNext != 'm')
                                    {
                                        break;
                                    }
                                    count++;
                                    lsc.MoveNext();
                                }

                                if (count <= 2)
                                {
                                    if (isMinutes)
                                    {

                                        //lowercase
                                        for (int c = mStart; c <= lsc.Index; c++)
                                        {
                                            sc.MoveTo(c);
                                            sc.ToLower();
                                        }
                                    }
                                    else
                                    {
                                        int a = 1;
                                        bool toLower = true;
                                        // If toLower stays true, the run goes to the uppercase
                                        // branch below; if an s is found first, it goes to the
                                        // lowercase branch.
                                        for (; lsc.CanPeekAhead(a); a++)
                                        {
                                            char ch = lsc.PeekAhead(a);
                                            if (ch == 'y' || ch == 'd')
                                            {
                                                break;
                                            }
                                            if (ch == 's')
                                            {
                                                toLower = false;
                                                break;
                                            }
                                            if (ch == 'h' || ch == 'm')
                                            {
                                                break;
                                            }
                                        }

                                        if (toLower)
                                        {
                                            //uppercase
                                            for (int c = mStart; c <= lsc.Index; c++)
                                            {
                                                sc.MoveTo(c);
                                                sc.ToUpper();
                                            }
                                        }
                                        else
                                        {
                                            //lowercase
                                            for (int c = mStart; c <= lsc.Index; c++)
                                            {
                                                sc.MoveTo(c);
                                                sc.ToLower();
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    //Force month caps for 3 or more m's
                                    for (int c = mStart; c <= lsc.Index; c++)
                                    {
                                        sc.MoveTo(c);
                                        sc.ToUpper();
                                    }
                                }

                                mStart = -1;
                            }
                        }
                    }
                }

                return sc.ToString();
            }
            catch (Exception)
            {
                return format;
            }
        }

        /// <summary>
        /// For a DateTime and an elapsed-time rule, counts whole hours, minutes or seconds from the
        /// fixed reference date to the value. It formats that count with each rule letter turned
        /// into '0', so [hh] gives at least two digits, and splices it into format at the bracket's
        /// position. E.g. a value 2 days 6 hours after the reference, with "[h]:mm", gives "54:mm".
        /// '$' rules and non-dates return format unchanged.
        /// </summary>
        public string InsertSpecialRule(object value, string format)
        {
            if (value.GetType() == typeof(DateTime))
            {
                DateTime dt = (DateTime)value;
                TimeSpan ts1 = TimeSpan.FromTicks(dt.Ticks);
                TimeSpan ts2 = TimeSpan.FromTicks(new DateTime(1899, 12, 31, 0, 0, 0, 0).Ticks);
                TimeSpan ts = (ts1.Subtract(ts2));

                if (_specialRule.StartsWith("h"))
                {
                    return format.Substring(0, _specialRuleLocation) + ((long)ts.TotalHours).ToString(_specialRule.Replace("h", "0")) + format.Substring(_specialRuleLocation);
                    
                }
                else if (_specialRule.StartsWith("m"))
                {
                    return format.Substring(0, _specialRuleLocation) + ((long)ts.TotalMinutes).ToString(_specialRule.Replace("m", "0")) + format.Substring(_specialRuleLocation);

                }
                else if (_specialRule.StartsWith("s"))
                {
                    return format.Substring(0, _specialRuleLocation) + ((long)ts.TotalSeconds).ToString(_specialRule.Replace("s", "0")) + format.Substring(_specialRuleLocation);
                }
                else
                {
                    return format;
                }
            }
            else
            {
                return format;
            }
        }

        #region Excel Fixes
        /// <summary>
        /// Rewrites Excel-only date codes outside quotes and escapes. 'e' becomes "yyyy". A run of
        /// three or more 'a' becomes the same number of 'd', e.g. "aaaa" becomes "dddd". A 'b' or
        /// 'B' followed by 1 or 2 has two characters removed from its position. Any other 'b'
        /// becomes 'm', whose case FixDateFormatting then decides.
        /// </summary>
        private string FixExcelSpecialDateFormatValues(string value)
        {
            try
            {
                StringChanger sc = new StringChanger(value);
                int aggregate = 0;

                while (sc.MoveNext())
                {
                    if (sc.CurrentChar == 'e' && !sc.InString && !sc.IsEscaped)
                    {
                        sc.ReplaceCurrent("yyyy");
                    }

                    if (sc.CurrentChar == 'a' && !sc.InString && !sc.IsEscaped)
                    {
                        aggregate++;
                    }
                    else
                    {
                        if (aggregate >= 3)
                        {
                            sc.MoveTo(sc.Index - aggregate);
                            for (int a = 0; a < aggregate; a++)
                            {
                                sc.ReplaceCurrent('d');
                                sc.MoveNext();
                            }
                        }
                        aggregate = 0;
                    }

                    if ((sc.CurrentChar == 'b' || sc.CurrentChar == 'B') && !sc.InString && !sc.IsEscaped)
                    {
                        if (sc.CanPeekNext)
                        {
                            if (sc.PeekNext == '1' || sc.PeekNext == '2')
                            {
                                sc.RemoveCurrent();
                                sc.RemoveCurrent();
                            }
                            else
                            {
                                sc.ReplaceCurrent('m');
                            }
                        }
                        else
                        {
                            sc.ReplaceCurrent('m');
                        }
                    }
                }

                string result = sc.ToString();
                // A run of 'a' that ends the text is never followed by another character, so it is
                // replaced here rather than in the loop.
                if (aggregate >= 3)
                {
                    result = result.Substring(0, result.Length - aggregate) + new string('d', aggregate);
                }
                return result;
            }
            catch (Exception)
            {
                // Returns _format, which in ToValue still holds this call's input, since the
                // assignment there happens only after the return.
                return _format;
            }
        }
        
        /// <summary>
        /// Only the first "AM/PM" becomes .NET's "tt". If there is none, the hour codes become
        /// 'H', since the hours then run on the 24-hour clock.
        /// </summary>
        private string FixExcelAMPM(string value)
        {
            try
            {
                // The search is case-insensitive, so am/pm and AM/PM both match.
                int amPMLocation = value.ToLower().IndexOf("am/pm");

                if (amPMLocation == -1)
                {
                    return ReplaceValidChars(value, 'h', "H");
                }

                return value.Substring(0, amPMLocation) + "tt" + value.Substring(amPMLocation + 5);
            }
            catch (Exception)
            {
                return _format;
            }
        }
        #endregion
        #endregion

        #region ToCellValue
        /// <summary>
        /// Formats one value with this section and wraps the text in an ExcelValue, adding the
        /// bracket color when one was given. _format is reset to the base format first, because
        /// every call rewrites it.
        /// </summary>
        public ExcelValue ToValue(object value, int cellWidth, Font font)
        {
            _format = _baseFormat;

            // Fraction output applies only to doubles; an int in a fraction section takes the
            // general path, using the whole base format, slash included.
            if (_isFraction && value.GetType() == typeof(double))
            {
                string val = "";
                Fraction f = null;

                // A fixed denominator such as /8 goes to Fractions.ToFraction; otherwise the power
                // of ten from DecodeDenominator is passed to ToBestFraction.
                if (_denominatorFixed)
                {
                    f = Fractions.ToFraction((double)value, _denominatorValue);
                }
                else
                {
                    f = Fractions.ToBestFraction((double)value, _denominatorValue);
                }

                _format = _numeratorFormat;

                // Above one, and with a whole-number part in the numerator format, the whole part
                // is printed with that part's format. ToString reads the _format set on the line
                // before. The whole part is prefixed to the numerator format, and the numerator
                // keeps only the remainder, e.g. 11 % 4 = 3.
                if (f.IsGreaterThanOne && _numeratorFormatSplit)
                {
                    _format = AdjustFormat(_numeratorFullNumberFormat, (int)(f.Numerator / f.Denominator));
                    _format = ToString((double)(f.Numerator / f.Denominator)) + _numeratorFormat;
                    f.Numerator = f.Numerator % f.Denominator;
                }

                // Each part is printed by first setting _format to its format and then calling
                // ToString, so the order of these assignments matters.
                _format = AdjustFormat(_format, (int)f.Numerator);
                val = ToString((double)f.Numerator) + "/";

                _format = _denominatorFormat;
                _format = AdjustFormat(_format, f.Denominator);
                val += ToString((double)f.Denominator);

                // _format now holds the finished fraction text, not a format.
                _format = val;

            }
            else
            {
                if (_isSpecialRule)
                {
                    // The elapsed count is spliced in by base-format position, so this must run
                    // before AdjustFormat or the date fixes change the format's length.
                    _format = InsertSpecialRule(value, _format);
                }

                _format = AdjustFormat(_format, value);

                // AM/PM becomes tt before the m-recasing pass, so the m of AM/PM is not treated as
                // a month or minute code.
                if (value.GetType() == typeof(DateTime))
                {
                    _format = FixExcelAMPM(_format);
                    _format = FixExcelSpecialDateFormatValues(_format);
                    _format = FixDateFormatting(_format);
                }

                // From here on, _format holds the formatted text rather than a format.
                _format = this.ToString(value);
            }

            // Padding, '?' and hiding act on the formatted text, and text values skip them. E.g.
            // "?42", printed by the format "?##", becomes "_042" and then "<M:V>0</M:V>42": a
            // hidden zero that keeps the column width.
            if (value.GetType() != typeof(string))
            {
                _format = InsertPadding(_format, cellWidth, font);
                _format = ReplaceValidChars(_format, '?', "_0");
                _format = HideCharacters(_format);
            }
            string val2 = _format;

            // Every named bracket sets a non-Empty color here, whether or not Color.FromName knows
            // the name.
            if (_checkColor != Color.Empty)
            {
                return new ExcelValue(val2, _checkColor);
            }
            else
            {
                return new ExcelValue(val2);
            }
        }

        /// <summary>
        /// Wraps each character marked by a preceding '_' in &lt;M:V&gt; and &lt;/M:V&gt; tags and
        /// drops the underscores. Adjacent marked characters share one pair of tags, so "_0_0"
        /// becomes "&lt;M:V&gt;00&lt;/M:V&gt;". A doubled underscore keeps the second '_' as the
        /// hidden character.
        /// </summary>
        private string HideCharacters(string format)
        {
            bool escapedString = false;
            bool escapedChar = false;

            bool include = false;

            bool hiding = false;
            bool hideMode = false;
            string result = "";

            for (int c = 0; c < format.Length; c++)
            {

                include = true;

                if (format[c] == '"' && !escapedChar)
                {
                    escapedString = !escapedString;
                }
                if (format[c] == '_')
                {
                    if (hideMode)
                    {
                        hideMode = false;
                    }
                    else
                    {
                        hideMode = true;
                    }

                    include = false;

                    if (!hiding)
                    {
                        result += "<M:V>";
                    }
                    else if (!hideMode)
                    {
                        include = true;
                    }

                    hiding = true;
                }

                else
                {
                    hideMode = false;
                }

                if (format[c] == '\\')
                {
                    if (escapedChar)
                    {
                        escapedChar = false;
                    }
                    else
                    {
                        escapedChar = true;
                    }
                }
                else
                {
                    escapedChar = false;
                }

                if (include)
                {
                    result += format[c];
                    if (hiding)
                    {
                        if (c != format.Length - 1 && format[c + 1] != '_')
                        {
                            hiding = false;
                        }
                        else if (c == format.Length - 1)
                        {
                            hiding = false;
                        }

                        if (!hiding)
                        {
                            result += "</M:V>";
                        }
                    }
                }
            }

            // A '_' at the very end opens a span with nothing in it; the span is closed here.
            if (hiding)
            {
                result += "</M:V>";
                hiding = false;
            }

            return result;
        }

        /// <summary>
        /// Handles Excel's "* " fill: the first live '*' followed by a space is replaced by hidden
        /// dots ("_." pairs) that fill the cell. The width is measured on the text with single '_'
        /// markers removed, adding '.' until MeasureString exceeds cellWidth, and the count is then
        /// reduced by one. E.g. if the sixth dot is the first to exceed the width, five pairs are
        /// inserted.
        /// </summary>
        private string InsertPadding(string format, int cellWidth, Font font)
        {
            try
            {
                if (format.IndexOf("* ") == -1)
                {
                    return format;
                }

                int padLocation = 0;
                int length = 0;
                string paddingString = "";
                string padFontString = "";

                StringChanger sc = new StringChanger(format);
                while (sc.FindNext('*'))
                {
                    if (!sc.IsEscaped && !sc.InString)
                    {
                        if (sc.PeekNext == ' ')
                        {
                            padLocation = sc.Index;
                            break;
                        }
                    }
                }

                // A padLocation of 0 counts as not found, so a "* " at the very start is left as
                // it is.
                if (padLocation > 0)
                {
                    padFontString = "";
                    bool include = false;
                    bool includeString = false;

                    sc.Reset();

                    while (sc.MoveNext())
                    {
                        include = true;

                        if (sc.CurrentChar == '_' && !sc.IsEscaped && !sc.InString)
                        {
                            if(includeString)
                            {
                                includeString = false;
                            }
                            else
                            {
                                includeString = true;
                                include = false;
                            }
                        }
                        else
                        {
                            includeString = false;
                        }

                        if (include)
                        {
                            padFontString += sc.CurrentChar;
                        }
                    }

                    // The Graphics comes from a throwaway Button and is cached statically for all
                    // later measurements.
                    if (_messageGraphics == null)
                    {
                        Button b = new Button();
                        _messageGraphics = b.CreateGraphics();
                    }

                    // If the text alone is already wider than the cell, length stays 0, and the "*
                    // " is simply removed.
                    while (true)
                    {
                        if (_messageGraphics.MeasureString(padFontString, font).Width <= cellWidth)
                        {
                            length++;
                            padFontString += ".";
                        }
                        else
                        {
                            break;
                        }
                    }

                    if (length > 0)
                    {
                        length--;
                    }
                    for (int i = 0; i < length; i++)
                    {
                        paddingString += "_.";
                    }

                    return format.Substring(0, padLocation) + paddingString + format.Substring(padLocation + 2);
                }

                return format;
            }
            catch (Exception)
            {
                return format;
            }
        }

        #endregion

        #region ToString
        /// <summary>
        /// Dispatches on the exact type, and other types fall back to their own ToString. Every
        /// overload formats with _format, so callers must set it first.
        /// </summary>
        public string ToString(object value)
        {
            if (value.GetType() == typeof(string))
            {
                return this.ToString((string)value);
            }
            else if (value.GetType() == typeof(double))
            {
                return this.ToString((double)value);
            }
            else if (value.GetType() == typeof(int))
            {
                return this.ToString((int)value);
            }
            else if (value.GetType() == typeof(DateTime))
            {
                return this.ToString((DateTime)value);
            }
            else
            {
                return value.ToString();
            }
        }

        /// <summary>
        /// Text is returned unchanged; the section's format is not applied to strings.
        /// </summary>
        public string ToString(string value)
        {
            return value;
        }

        /// <summary>
        /// Reads a lowercased '$' rule. "$-f800" and "$-f400" replace the working format with the
        /// current culture's long date or long time pattern and keep the current LCID. Any other
        /// rule is read as hex after its first two characters, e.g. "$-409" gives 0x409 = 1033.
        /// Anything that fails to parse returns the current LCID.
        /// </summary>
        private int DecodeSpecialDateRule()
        {
            int currentLCID = Thread.CurrentThread.CurrentCulture.LCID;

            try
            {
                if (_specialRule == "$-f800")
                {
                    _format = Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongDatePattern;
                }
                else if (_specialRule == "$-f400")
                {
                    _format = Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern;
                }
                else
                {
                    int lcid = System.Convert.ToInt32(_specialRule.Substring(2), 16);
                    // Codes of 50000 or more are mapped to 5121.
                    if (lcid >= 50000)
                    {
                        return 5121;
                    }
                    else
                    {
                        return lcid;
                    }
                }
            }
            catch (Exception)
            {

            }

            return currentLCID;
        }

        /// <summary>
        /// With a special rule, the thread culture is switched to the rule's LCID only for this
        /// ToString call and then put back, so culture-dependent parts such as month names follow
        /// that locale. The rule is decoded first, so a replaced pattern is already in _format.
        /// </summary>
        public string ToString(DateTime value)
        {
            if (_isSpecialRule)
            {
                int lcid = Thread.CurrentThread.CurrentCulture.LCID;
                int lcid2 = DecodeSpecialDateRule();

                // Switching is skipped when the rule's LCID matches the current one, which
                // includes every rule that failed to parse.
                bool useCulture = (lcid != lcid2);

                if (useCulture)
                {
                    Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo(lcid2);
                }

                string val = value.ToString(_format);

                if (Thread.CurrentThread.CurrentCulture.LCID != lcid)
                {
                    Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo(lcid);
                }

                return val;
            }
            return value.ToString(_format);
        }

        /// <summary>
        /// Outside Defined mode the sign is dropped, because a negative section supplies its own
        /// sign or parentheses: with "0;(0)", -5 reaches the second section and prints as (5).
        /// </summary>
        public string ToString(int value)
        {
            if (_mode == RuleModes.Defined)
            {
                return "" + value.ToString(_format);
            }
            return "" + System.Math.Abs(value).ToString(_format);
        }

        /// <summary>
        /// Same sign rule as the int overload; a Defined section keeps the sign, since it can match
        /// values of either sign.
        /// </summary>
        public string ToString(double value)
        {
            if (_mode == RuleModes.Defined)
            {
                return "" + value.ToString(_format);
            }
            return "" + System.Math.Abs(value).ToString(_format);
        }
        #endregion
    }
}
