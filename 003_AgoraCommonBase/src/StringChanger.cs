using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;

namespace Agora.Common.Base
{
    /// <summary>
    /// <para>The following is a simple class that employs a buffer to store and edit text.
    ///Think of it as a good starting point for a C#
    ///compiler, or a full-featured text editor.  </para>
    ///<para>
    ///I was testing out the new for-each syntax in C#
    ///for enumerating, only to discover that after performing a Remove or Insert
    ///operation, I couldn't continue using the Enumerator.
    ///This class solves that by automatically advancing/resetting the enumerator
    ///on Insert and Remove to the last position, out of grace for the end-user.   </para>
    ///<para>
    ///All of the text and formulas within the do/while
    ///loop work together nicely with the nightmarish C# language as a whole.
    ///Expression statements, such as assignments and IF blocks conform to the simple <code>bool false()</code>
    ///rule, and coding is condensed to match that of C#'s own.  </para>
    ///<para>
    ///Started out as an experimental tool used to see just
    ///how far I was going to continue writing C# (I knew sooner) but it has proven
    ///to be one of my most favoured tools of the trade.  </para>
    ///<para>
    ///Currently used for resizing C#-based textboxes dynamically,
    ///while syntax highlighting.
    ///Basically, a one-way bridge that changes text from one state to another,
    ///mirrored by IEnumerator, yet not bound to a single entity, whereas the
    ///StringBuilder is better off for repetitive insertions and simple tasks.  </para>
    ///<para>
    ///One way you can tell WHEN you shouldn't use this class is:<br/>
    ///     a) A simple Find and Replace.
    ///</para>
    /// </summary>
    public class StringChanger : IEnumerator
    {

        /// <summary>
        /// Both flags are toggled each time a quote is stepped onto, so they are only right when
        /// the buffer is walked in order from the start.
        /// </summary>
        private Boolean _inString = false;            //For CheckCurrent
        private Boolean _inQuotes = false;            //For CheckCurrent
        private String _buffer = "";                  //Main text buffer
        private Int32 _index = -1;                    //Pointer index over Buffer

        //Constructors
        public StringChanger(String buffer)
        {
            _buffer = buffer;
        }

        //Common Methods

        //Export
        public override String ToString()
        {
            return _buffer;
        }

        public void Reset()
        {
            _index = -1;
            _inString = false;
            _inQuotes = false;
        }

        //Enumerator Methods

        public Object Current
        {
            get
            {
                // Returns null at -1 before the first MoveNext and at Length after the end, so
                // CurrentChar throws in those positions.
                if (_index < 0 || _index >= _buffer.Length)
                {
                    return null; //VB.NET enumerators work this way
                }
                else
                {
                    return _buffer[_index]; //Return current char
                }
            }
        }

        public Boolean MoveNext()
        {

            _index++; //Keep moving forward
            if (_index < 0 || _index >= _buffer.Length)
            {
                // The index stays past the end, so calling MoveNext again keeps returning false.
                return false; //VB.NET uses this instead of an exception
            }
            CheckCurrent(); //Make sure string checker gets right value
            return true; //Successful iteration
        }

        /// <summary> current char, but as char </summary>
        public char CurrentChar
        {
            get
            {
                return (char)Current;
            }
        }

        /// <summary> current position is a number? </summary>
        public Boolean IsNumeric
        {
            get
            {
                switch (CurrentChar)
                {
                    case '0':
                    case '1':
                    case '2':
                    case '3':
                    case '4':
                    case '5':
                    case '6':
                    case '7':
                    case '8':
                    case '9':
                        return true;
                    default:
                        return false;
                }
            }
        }

        /// <summary> current position is a letter? </summary>
        public Boolean IsLetter
        {
            get
            {
                // Only ASCII letters count; accented and other Unicode letters return false.
                Int32 v = CurrentChar;
                //65-90 = A-Z
                if (v >= 65 && v <= 90) return true;

                //97-122 = a-z
                if (v >= 97 && v <= 122) return true;

                return false;
            }
        }

        /// <summary> convert current position to upper case </summary>
        public void ToUpper()
        {
            // Some characters change length on case conversion, which shifts later text relative
            // to the index.
            ReplaceCurrent(CurrentChar.ToString().ToUpper());
        }

        /// <summary> convert current position to lower case </summary>
        public void ToLower()
        {
            ReplaceCurrent(CurrentChar.ToString().ToLower());
        }

        /// <summary> replace current position with a char </summary>
        public void ReplaceCurrent(char newChar)
        {
            // Replacing does not re-run CheckCurrent, so replacing or adding a quote leaves the
            // quote flags out of step.
            _buffer = _buffer.Substring(0, _index) + newChar + _buffer.Substring(_index + 1);
        }

        /// <summary> replace current position with a String buffer </summary>
        public void ReplaceCurrent(String newBuffer)
        {
            _buffer = _buffer.Substring(0, _index) + newBuffer + _buffer.Substring(_index + 1);
        }

        /// <summary> insert new String buffer right before current position </summary>
        public void Insert(String buffer)
        {
            // The inserted text takes the current position, so the index now points at its first
            // character, not the old current one.
            _buffer = _buffer.Substring(0, _index) + buffer + _buffer.Substring(_index);
        }

        /// <summary> remove current position and recheck </summary>
        public void RemoveCurrent()
        {
            _buffer = _buffer.Substring(0, _index) + _buffer.Substring(_index + 1);
            // The character that slid into this position must be checked, otherwise a quote moved
            // here would not toggle the flags. It is skipped if the removed character was the last
            // one.
            if (_index < _buffer.Length) CheckCurrent(); //Important
        }

        /// <summary> directly change position to end of buffer </summary>
        public void MoveToEnd()
        {
            _index = _buffer.Length;
            // The flags only track state when walking in order, so a jump resets them.
            _inString = false; //Reset this, since no action was taken
            _inQuotes = false; //Reset this, since no action was taken
        }

        /// <summary> directly change position to start of buffer </summary>
        public void MoveToStart()
        {
            Reset();
        }

        /// <summary> directly move position to any place in buffer </summary>
        /// <param name="index">position to go to</param>
        public void MoveTo(int index)
        {
            // Moving step by step keeps the quote flags updated. A target out of range runs to the
            // end and stops there, and moving back walks backwards to get the flags.
            if (index == _index) return;
            if (index < _index)
            {
                while (MoveLast())
                {
                    if (index == _index) return;
                }
            }
            else
            {
                while (MoveNext())
                {
                    if (index == _index) return;
                }
            }
        }
        /// <summary> current enumerator position </summary>
        public int Index
        {
            get
            {
                return _index;
            }
        }

        /// <summary> find value from beginning (reset) </summary>
        /// <param name="value">char to look for</param>
        public Boolean Find(char value)
        {
            //Start at the beginning
            Reset();
            return FindNext(value);
        }

        /// <summary> search forward for a char </summary>
        /// <param name="value">char to look for</param>
        public Boolean FindNext(char value)
        {
            //Store current enumerator status:
            Boolean inString = _inString;
            Boolean inQuotes = _inQuotes;
            int index = _index;

            while (MoveNext())
            {
                // Matches inside double- or single-quoted text or just after a backslash are
                // ignored. A quote character can still match on the step that opens it, because
                // the flag has already flipped.
                if (value == _buffer[_index] & !IsEscaped & !_inString & !_inQuotes)
                {
                    return true;
                }
            }

            //Return enumerator back to original pos:
            _index = index;
            _inString = inString;
            _inQuotes = inQuotes;
            return false;
        }

        /// <summary> search backwards for a char </summary>
        /// <param name="value">char to look for</param>
        public Boolean FindLast(char value)
        {
            //Store current enumerator status:
            Boolean inString = _inString;
            Boolean inQuotes = _inQuotes;
            int index = _index;

            while (MoveLast())
            {
                if (value == _buffer[_index] & !IsEscaped & !_inString & !_inQuotes)
                {
                    return true;
                }
            }

            //Return enumerator back to original pos:
            _index = index;
            _inString = inString;
            _inQuotes = inQuotes;
            return false;
        }

        /// <summary> can check next char, but not move this ptr </summary>
        public Boolean CanPeekNext
        {
            get
            {
                //Check for out of bounds exception
                return _index + 1 < _buffer.Length;
            }
        }

        /// <summary> check next char, but not move this ptr </summary>
        public char PeekNext
        {
            get
            {
                //Check for out of bounds exception
                if (_index + 1 < _buffer.Length)
                {
                    return _buffer[_index + 1];
                }
                else
                {
                    // Unlike Current, peeking past the ends throws rather than returning null.
                    throw new IndexOutOfRangeException("There is nothing to see here");
                }
            }
        }

        /// <summary> check char in front, but not move this ptr </summary>
        public char PeekAhead(int distance)
        {
            //Check for out of bounds exception
            if (_index + distance < _buffer.Length)
            {
                return _buffer[_index + distance];
            }
            else
            {
                throw new IndexOutOfRangeException("There is nothing to see here");
            }
        }

        /// <summary> can check a char in front, but not move this ptr </summary>
        public Boolean CanPeekAhead(int distance)
        {
            //Check for out of bounds exception
            return _index + distance < _buffer.Length;
        }

        /// <summary> can check last char, but not move this ptr </summary>
        public Boolean CanPeekLast
        {
            get
            {
                return _index - 1 >= 0;
            }
        }

        /// <summary> check last char, but not move this ptr </summary>
        public char PeekLast
        {
            get
            {
                //Check for out of bounds exception
                if (_index - 1 >= 0)
                {
                    return _buffer[_index - 1];
                }
                else
                {
                    throw new IndexOutOfRangeException("There is nothing to see here");
                }
            }
        }

        /// <summary> can check a char behind, but not move this ptr </summary>
        public Boolean CanPeekBehind(int distance)
        {
            return _index - distance >= 0;
        }

        /// <summary> check a char behind, but not move this ptr </summary>
        public char PeekBehind(int distance)
        {
            //Check for out of bounds exception
            if (_index - distance >= 0)
            {
                return _buffer[_index - distance];
            }
            else
            {
                throw new IndexOutOfRangeException("There is nothing to see here");
            }
        }

        /// <summary>
        /// Flips the string flag on an unescaped double quote outside single quotes, and the quote
        /// flag on an unescaped single quote outside a string. Going backwards uses the same
        /// toggling, so each flag is a parity rather than a true nesting state.
        /// </summary>
        private void CheckCurrent()
        {
            //Check current char
            if (_buffer[_index] == '"')
            {
                //This is for StringChecking
                if( ! IsEscaped & !_inQuotes)
                {
                    _inString = ! _inString; //Invert
                }
            }
            else if (_buffer[_index] == '\'' & !IsEscaped & !_inString)
            { 
                //This is for Char checking
                _inQuotes = ! _inQuotes; //Invert
         
            }
            else
            {
                //Regular character - do nothing
            }
        }

        /// <summary> currently inside array of chars </summary>
        public Boolean InString
        {
            get
            {
                return _inString;
            }
        }

        /// <summary> currently inside a single-quoted char </summary>
        public Boolean InQuotes
        {
            get
            {
                return _inQuotes;
            }
        }

        /// <summary> currently on an escaped quotation </summary>
        public Boolean IsEscaped
        {
            get
            {
                // The run of backslashes just before this position is counted, and the character
                // is escaped only when that run is odd.
                Int32 count = 0;
                while (_index - count > 0 && _buffer[_index - count - 1] == '\\') count++;
                return count % 2 == 1;
            }
        }

        /// <summary> move backwards one character in buffer </summary>
        public Boolean MoveLast()
        {
            //Move backward one
            _index--;

            //Check for out of bounds issues
            if (_index < 0 || _index >= _buffer.Length)
            {
                // Stepping before the start resets both flags, matching the state after Reset.
                _inQuotes = false; //Reset
                _inString = false; //Reset
                return false;      //VB.NET enumerators work this way
            }

            //Keep track of inError, _inQuotes
            CheckCurrent();
            return true; //Successful iteration
        }
    }
}
