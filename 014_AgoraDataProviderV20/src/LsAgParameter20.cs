/*
 * Holds one command parameter and turns its value into a literal that can be written straight into
 * SQL text. Assigning Value also sets DbType from the CLR type of that value, so a DbType set
 * before the value is overwritten. FormattedValue then picks a rendering by DbType: quoted and
 * escaped for strings, a quoted year-month-day for dates, and invariant-culture text for
 * everything else. Size, SourceColumnNullMapping and the IsNullable setter throw rather than store
 * anything.
 */
using System;
using System.Data;
using System.Data.Common;
using System.Globalization;

namespace Agora.DataProvider.V20
{
    public class LsAgParameter20 : DbParameter
    {
        /// <summary>
        /// Object until a value is assigned or ResetDbType runs; the Value setter replaces it on
        /// every assignment.
        /// </summary>
        private DbType mDbType = DbType.Object;
        private ParameterDirection mDirection = ParameterDirection.Input;
        private string mParamName = "";
        private string mSourceColumn = "";
        private DataRowVersion mSourceVersion = DataRowVersion.Current;
        private bool mNullable = false;
        private object mValue = null;

        #region " Properties "

        public override DbType DbType
        {
	        get { return mDbType; }
	        set { mDbType = value; }
        }

        public override ParameterDirection Direction
        {
	        get { return mDirection; }
	        set { mDirection = value;}
        }

        public override bool IsNullable
        {
	        get { return mNullable; }
	        // IsNullable can only be read, and it reports false because nothing in this class
	        // writes mNullable.
	        set { throw new Exception("IsNullable not supported by Vision"); }
        }

        public override string ParameterName
        {
	        get { return mParamName; }
	        set { mParamName = value;}
        }

        public override void ResetDbType()
        {
            mDbType = DbType.Object;
        }

        public override int Size
        {
	        get { throw new Exception("Size not supported by Vision"); }
	        set { throw new Exception("Size not supported by Vision"); }
        }

        public override string SourceColumn
        {
	        get { return mSourceColumn; }
	        set { mSourceColumn = value; }
        }

        public override bool SourceColumnNullMapping
        {
	        get { throw new Exception("SourceColumnNullMapping not supported by Vision"); }
	        set { throw new Exception("SourceColumnNullMapping not supported by Vision"); }
        }

        public override DataRowVersion SourceVersion
        {
	        get { return mSourceVersion; }
	        set { mSourceVersion = value; }
        }

        public override object Value
        {
	        get { return mValue; }
	        set
	        {
		        mValue = value;
		        // Runs after the store, so only a DbType assignment made after Value overrides the
		        // inferred type; null and DBNull both give DbType.Object.
		        this.DbType = this.inferType(value);
	        }
        }

        #endregion


        // Produce a version of the value suitable for direct insertion into SQL
        internal string FormattedValue()
        {
            string s;
            try
            {
                // The rendering is chosen by DbType, not by the runtime type of Value, so the two
                // must agree: a String type over an int value fails the cast below.
                switch (this.DbType)
                {
                    case DbType.AnsiString:
                    case DbType.String:
                    case DbType.AnsiStringFixedLength:
                    case DbType.StringFixedLength:
                        // Null and DBNull are written as the quoted text '<IS NULL>' in every
                        // branch, not as the SQL NULL keyword.
                        if ((Value == null) || (Value == DBNull.Value))
                            s = "'<IS NULL>'";
                        else
                            s = this.groom((string)Value);
                        break;
                    case DbType.Date:
                    case DbType.DateTime:
                        if ((Value == null) || (Value == DBNull.Value))
                            s = "'<IS NULL>'";
                        else
                            s = "'" + ((DateTime)Value).Year + "-" + ((DateTime)Value).Month + "-" + ((DateTime)Value).Day + "'";
                        break;
                    default:
                        if ((Value == null) || (Value == DBNull.Value))
                            s = "'<IS NULL>'";
                        else
                            s = Convert.ToString(Value, CultureInfo.InvariantCulture);
                        break;
                }
            }
            catch (Exception)
            {
                // Any failure while formatting, such as a bad cast, surfaces as a bare
                // InvalidCastException without the original message.
                throw new InvalidCastException();
            }

            return s;
        }

        // Quote the string for the SQL text. Quote markers that it carries are stripped, but for
        // {/qt},{/qt} between the items of a list, so each item goes in as one literal
        private string groom(string blurb)
        {
            string delim1 = "{/qt}";
            string delim2 = "{/^qt}";
            string quote = "'";
            string doubleQuote = "''";

            // Quotes are doubled before the list separators are rewritten, so the quotes inserted
            // between items are not doubled: a{/qt},{/qt}b'c becomes 'a','b''c'. This test runs
            // first, so a string holding both markers takes this path and keeps any {/^qt}.
            if (blurb.Contains(delim1))
            {
                // This is a special piece of StrSql with attached quote symbols that needs to be stripped
                return quote + blurb.Replace(quote, doubleQuote).Replace(delim1 + "," + delim1, quote + "," + quote).Replace(delim1, "") + quote;
            }
            else if (blurb.Contains(delim2))
            {
                // The {/^qt} marker is removed before quotes are doubled, so only the caller's own
                // quotes get escaped: it's{/^qt} gives 'it''s'.
                return quote + blurb.Replace(delim2, "").Replace(quote, doubleQuote) + quote;
            }
            else
            {
                // Plain text: each single quote is doubled and the whole is wrapped, so a'b gives
                // 'a''b'.
                return quote + blurb.Replace(quote, doubleQuote) + quote;
            }
        }

        // Guess what kind of SQL type this parameter should be given based on its CLR equivalent
        private DbType inferType(object value)
        {
            if (value == null)
            {
                return DbType.Object;
            }
            else
            {
                // Maps by TypeCode, so every non-primitive such as Guid or byte[] falls under
                // TypeCode.Object and becomes DbType.Object.
                switch (Type.GetTypeCode(value.GetType()))
                {
                    case TypeCode.Empty:
                        return DbType.String;
                    case TypeCode.Object:
                        return DbType.Object;
                    case TypeCode.DBNull:
                        return DbType.Object;
                    case TypeCode.Boolean:
                        return DbType.Boolean;
                    case TypeCode.Char:
                    case TypeCode.SByte:
                    case TypeCode.UInt16:
                    case TypeCode.UInt32:
                    case TypeCode.UInt64:
                        // Char, SByte and unsigned integers are refused; the Value setter has
                        // already stored the value when this throws, so the parameter keeps the
                        // new value with its previous DbType.
                        throw new SystemException("Invalid data type");
                    case TypeCode.Byte:
                        return DbType.Byte;
                    case TypeCode.Int16:
                        return DbType.Int16;
                    case TypeCode.Int32:
                        return DbType.Int32;
                    case TypeCode.Int64:
                        return DbType.Int64;
                    case TypeCode.Single:
                        return DbType.Single;
                    case TypeCode.Double:
                        return DbType.Double;
                    case TypeCode.Decimal:
                        return DbType.Decimal;
                    case TypeCode.DateTime:
                        return DbType.DateTime;
                    case TypeCode.String:
                        return DbType.String;
                    default:
                        throw new SystemException("Value is of unknown data type");
                }
            }
        }
    }
}
