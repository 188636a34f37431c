/*
 * Rewrites a SQL SELECT statement, which may be an outer SELECT over a parenthesized subquery, so
 * that bracketed column descriptions become bracketed field code paths looked up through the
 * connection's gateway. A caller sets sqlCmd and calls parseCommand, which splits the text into
 * the outer query, the inner query and the inner SELECT, FROM, WHERE, GROUP BY and ORDER BY parts.
 * The caller then calls convertStatement, which rewrites the outer column list before the inner
 * one, turns alias brackets into double quotes and, when a mandatory superfield exists and there
 * is no WHERE, adds a filter on it. All of this state lives in private string fields shared across
 * those calls, and the result is read back through subSelectCmd and columnList. A static lookup
 * overload resolves a single column when the product, table and superfield are already known.
 */
using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using Agora.Gateway;
using Agora.Engine;

namespace Agora.DataProvider.V20
{
    /// <summary>
    /// An instance carries the state of one statement. parseCommand only overwrites the parts it
    /// finds, so WHERE, GROUP BY and ORDER BY text from an earlier parse survives into a later one
    /// when the new statement lacks that clause.
    /// </summary>
    public class AlriVikqlSyntax
    {
        /// <summary>
        /// Raw statement set through sqlCmd. parseCommand trims it in place, and it is used
        /// unchanged as the inner query when the text holds at most one SELECT.
        /// </summary>
        private string _sqlCmd = "";
        /// <summary>
        /// Outer query text up to, but not including, the '(' that opens the subquery. It is empty
        /// when there is no outer query.
        /// </summary>
        private string _selectParent = "";
        /// <summary>
        /// Outer column list split on commas. It is an empty list, not null, when there is no outer
        /// column text.
        /// </summary>
        private List<string> _selectParentColumns;
        /// <summary>
        /// Outer column text between SELECT (after any TOP n or TOP n PERCENT) and FROM. It is
        /// rewritten in step with _selectParent and is finally swapped into the inner query.
        /// </summary>
        private string _selectParentSelectPart = "";
        /// <summary>
        /// Holds the first bracketed word after the statement's last ')', when one is found.
        /// </summary>
        private string _subselectAlias = "";
        /// <summary>
        /// Inner query text, or the whole statement when there is no outer query. Conversion edits
        /// this string in place, and subSelectCmd returns it.
        /// </summary>
        private string _subSelectQuery = "";
        /// <summary>
        /// SELECT list of the inner query. It must stay textually identical to its occurrence in
        /// _subSelectQuery, because the final outer-column substitution finds it with
        /// String.Replace.
        /// </summary>
        private string _selectPart = "";
        /// <summary>
        /// Clause bodies of the inner query, each without its keyword and trimmed. For example,
        /// "... FROM [P.T] AS [t] WHERE [SF]='1'" gives _fromPart "[P.T] AS [t]" and _wherePart
        /// "[SF]='1'".
        /// </summary>
        private string _fromPart = "";
        private string _wherePart = "";
        private string _groupPart = "";
        private string _orderPart = "";
        /// <summary>
        /// Each letter is spelled as a character class, so matching ignores case without
        /// RegexOptions.IgnoreCase. There are no word boundaries, so these letters also match
        /// inside longer words.
        /// </summary>
        private static string SELECT = "[Ss][Ee][Ll][Ee][Cc][Tt]";
        /// <summary>
        /// TOP needs exactly one whitespace character before its digits, as in "TOP 10". GROUP BY
        /// and ORDER BY likewise need exactly one space between their words.
        /// </summary>
        private static string TOP = @"[Tt][Oo][Pp]\s\d+";
        private static string TOP_PERCENT = TOP + @"\s[Pp][Ee][Rr][Cc][Ee][Nn][Tt]";
        private static string FROM = "[Ff][Rr][Oo][Mm]";
        private static string WHERE = "[Ww][Hh][Ee][Rr][Ee]";
        private static string GROUP = "[Gg][Rr][Oo][Uu][Pp] [Bb][Yy]";
        private static string ORDER = "[Oo][Rr][Dd][Ee][Rr] [Bb][Yy]";
        private static string AS = "[Aa][Ss]";
        /// <summary>
        /// Every call to the instance reverseColumnLookup sets both fields, and
        /// convertSubselectStatement reads them to add a WHERE filter. They therefore hold the
        /// values from the last column looked up.
        /// </summary>
        private string superfieldCode = "";
        private string superfieldValue = "";

        private bool isDefinedQuery;


        /// <summary>
        /// Write-only input; it must be set before parseCommand.
        /// </summary>
        internal string sqlCmd
        {
            set { _sqlCmd = value; }
        }

        /// <summary>
        /// The converted inner query, meaningful after convertStatement.
        /// </summary>
        internal string subSelectCmd
        {
            get { return _subSelectQuery; }
        }

        /// <summary>
        /// Filled by convertSubselectStatement from the inner SELECT list. It is replaced by the
        /// outer column list when the outer text is swapped into the inner query.
        /// </summary>
        internal List<String> columnList;

        private List<String> selectParentColumns
        {
            get { return _selectParentColumns; }
        }

        public AlriVikqlSyntax()
        {
        }

        /// <summary>
        /// The outer conversion must run first. convertSubselectStatement ends by copying the
        /// converted outer column text into the inner query, and it reads the superfield fields
        /// left by the last lookup.
        /// </summary>
        internal void convertStatement(LsAgCommand20 comm)
        {
            convertSelectParent(comm);
            convertSubselectStatement(comm);
        }

        internal void convertSubselectStatement(LsAgCommand20 comm)
        {
            // Throws when parseCommand found no inner SELECT list.
            parseSelectStatementIntoColumns();

            // Only an entry exactly equal to "*" is skipped. After the comma split, an entry such
            // as " *" with a leading space is not equal to "*".
            for (int i = 0; i < columnList.Count; i++)
            {
                if (columnList[i] != "*")
                {
                    string code = getColumnCode(columnList[i]);
                    string alias = getColumnAlias(columnList[i]);

                    // An empty string or "[]" means no field matched, so the column text stays and
                    // only its alias is requoted.
                    string codeConversion = reverseColumnLookup(comm, code);
                    if (codeConversion != "" && codeConversion != "[]")
                    {
                        // String.Replace changes every occurrence, so the same bracketed name in
                        // WHERE, GROUP BY or ORDER BY is converted too. Example: "[Amount_F12]"
                        // resolving to "[F12]" turns "SELECT [Amount_F12] AS [Amt] FROM ..." into
                        // "SELECT [F12] AS "Amt" FROM ...".
                        _subSelectQuery = _subSelectQuery.Replace(code, codeConversion);
                        _selectPart = _selectPart.Replace(code, codeConversion);

                        if (alias != "")
                        {
                            _subSelectQuery = _subSelectQuery.Replace(alias, fixAliasQuotes(alias));
                            _selectPart = _selectPart.Replace(alias, fixAliasQuotes(alias));
                        }
                    }
                    else
                    {
                        if (alias != "")
                        {
                            _subSelectQuery = _subSelectQuery.Replace(alias, fixAliasQuotes(alias));
                            _selectPart = _selectPart.Replace(alias, fixAliasQuotes(alias));
                        }
                    }
                }
            }

            // Removes everything from the first standalone "AS" in the FROM part onward, matched
            // case-insensitively, out of the subquery. This drops the table alias text from the
            // query.
            Regex regex = new Regex(@"(?<=[\s\]])" + AS + @"(?=[\s\[]).*", RegexOptions.Singleline);
            // Example: _fromPart "[P.T] AS [t]" gives the match "AS [t]", leaving "FROM [P.T] "
            // followed by any later clause. The lookbehind and lookahead keep the letters "as"
            // inside a name, as in "[Base]", from matching. Replace removes this text wherever it
            // occurs in the inner query.
            Match match = regex.Match(_fromPart);
            if (match.Success)
            {
                _subSelectQuery = _subSelectQuery.Replace(match.Value, "");
            }

            // With no WHERE and a superfield code from the last lookup, a filter is inserted at
            // the whitespace before the first GROUP BY or ORDER BY, or added at the end otherwise.
            // Example: "SELECT [F12] FROM [P.T] ORDER BY [F12]" with code SF and value 42 becomes
            // "SELECT [F12] FROM [P.T] WHERE [SF]='42' ORDER BY [F12]".
            if (_wherePart == "" && superfieldCode != "")
            {
                match = new Regex(@"\s(" + GROUP + "|" + ORDER + ")", RegexOptions.Singleline).Match(_subSelectQuery);
                if (match.Success)
                {
                    _subSelectQuery = _subSelectQuery.Insert(match.Index, " WHERE [" + superfieldCode + "]='" + superfieldValue + "'");
                }
                else
                {
                    _subSelectQuery = _subSelectQuery + "WHERE [" + superfieldCode + "]='" + superfieldValue + "'";
                }
            }

            // With no outer query, the inner SELECT list and columnList stay as converted above.
            if (_selectParentSelectPart != "")
            {
                // Nothing is swapped when the outer column text contains an empty bracket pair.
                if (!_selectParentSelectPart.Contains("[]"))
                {
                    // The outer column text replaces the inner SELECT list, so the converted outer
                    // names and quoted aliases become the result's columns. When "DISTINCT" occurs
                    // anywhere in the inner query, that word is first removed from the outer text.
                    _subSelectQuery = _subSelectQuery.Replace(_selectPart, _subSelectQuery.Contains("DISTINCT") ? _selectParentSelectPart.Replace("DISTINCT", "") : _selectParentSelectPart);
                    columnList = _selectParentColumns;
                }
            }
        }

        /// <summary>
        /// Applies the same per-column rewrite as convertSubselectStatement to the outer query and
        /// its column text. Each lookup reads the inner query's FROM part, so outer columns are
        /// resolved against the inner table. With no outer query the list is empty and nothing
        /// changes.
        /// </summary>
        internal void convertSelectParent(LsAgCommand20 comm)
        {
            parseSelectParentStatementIntoColumns();

            for (int i = 0; i < _selectParentColumns.Count; i++)
            {
                if (_selectParentColumns[i] != "*")
                {
                    string code = getColumnCode(_selectParentColumns[i]);
                    string alias = getColumnAlias(_selectParentColumns[i]);

                    string codeConversion = reverseColumnLookup(comm, code);
                    // The alias is requoted whether or not the column resolved. When it did
                    // resolve, the code is replaced first, below.
                    if (codeConversion == "" || codeConversion == "[]")
                    {
                        if (alias != "")
                        {
                            _selectParent = _selectParent.Replace(alias, fixAliasQuotes(alias));
                            _selectParentSelectPart = _selectParentSelectPart.Replace(alias, fixAliasQuotes(alias));
                        }
                    }

                    if (codeConversion != "" && codeConversion != "[]")
                    {
                        _selectParent = _selectParent.Replace(code, codeConversion);
                        _selectParentSelectPart = _selectParentSelectPart.Replace(code, codeConversion);

                        if (alias != "")
                        {
                            _selectParent = _selectParent.Replace(alias, fixAliasQuotes(alias));
                            _selectParentSelectPart = _selectParentSelectPart.Replace(alias, fixAliasQuotes(alias));
                        }
                    }
                }
            }
        }

        internal void parseCommand()
        {
            // getSubSelect must run before the other steps, because each of them reads
            // _selectParent or _subSelectQuery. Example: "SELECT [A] AS [x] FROM (SELECT [A] FROM
            // [P.T] WHERE [SF]='1') AS [s]" yields outer column text "[A] AS [x]", inner query
            // "SELECT [A] FROM [P.T] WHERE [SF]='1'", _selectPart "[A]", _fromPart "[P.T]" and
            // _wherePart "[SF]='1'".
            _sqlCmd = _sqlCmd.Trim();
            try
            {
                getSubSelect(_sqlCmd);
                getSelectParentSelectPart(_selectParent);
                getSelect(_subSelectQuery);
                getFrom(_subSelectQuery);
                getWhere(_subSelectQuery);
                getOrder(_subSelectQuery);
                getGroup(_subSelectQuery);

                string fullQuery = "SELECT " + _selectPart + " FROM " + _fromPart;

                if (_wherePart != "")
                {
                    fullQuery += " WHERE " + _wherePart;
                }
                if (_groupPart != "")
                {
                    fullQuery += " GROUP BY " + _groupPart;
                }
                if (_orderPart != "")
                {
                    fullQuery += " ORDER BY " + _orderPart;
                }
            }
            catch (Exception e)
            {
                // Any failure reaches the caller as a plain Exception that carries only the
                // original message.
                throw new Exception(e.Message);
            }
        }

        /// <summary>
        /// Splits outer and inner query by counting SELECT matches. With more than two, only the
        /// text between the first '(' and the last ')' is kept and recounted. With two or more
        /// after that, the inner query runs from the second SELECT to the first ')' followed by AS,
        /// and the outer query is everything before the '(' preceding that SELECT. If no such ')
        /// AS' follows, neither field is set here.
        /// </summary>
        private void getSubSelect(string sql)
        {
            Regex regex = new Regex(SELECT, RegexOptions.Singleline);
            MatchCollection matches = regex.Matches(sql);

            if (matches.Count > 2)
            {
                int iLeftParen = sql.IndexOf('(') + 1;
                int iRightParen = sql.LastIndexOf(')');

                sql = sql.Substring(iLeftParen, sql.Length - iLeftParen - (sql.Length - iRightParen));
                matches = regex.Matches(sql);
            }
            if (matches.Count > 1)
            {
                // The comma test compares against an uppercase "FROM" only. It takes the text
                // between the first and second comma (or FROM), cut at its first line break.
                // Example: in "SELECT [a], [b] AS [b] FROM (SELECT ...) AS [s]" the text is " [b]
                // AS [b] ", code and alias are both "[b]", so the parenthesized "SELECT ..."
                // becomes the inner query and the outer query is cleared.
                if (sql.IndexOf(',') >= 0 && sql.IndexOf(',') < sql.IndexOf("FROM"))
                {
                    int secondComma = sql.IndexOf(',', sql.IndexOf(',') + 1);
                    if (secondComma < 0)
                    {
                        secondComma = sql.IndexOf("FROM");
                    }
                    string firstColumn = sql.Substring(sql.IndexOf(',') + 1, secondComma - sql.IndexOf(',') - 1);
                    if (firstColumn.IndexOf('\n') > 0)
                    {
                        firstColumn = firstColumn.Substring(0, firstColumn.IndexOf('\n'));
                    }
                    if (firstColumn.IndexOf("AS") >= 0)
                    {
                        string code = firstColumn.Substring(0, firstColumn.IndexOf("AS")).Trim();
                        string alias = firstColumn.Substring(firstColumn.IndexOf("AS") + 2).Trim();

                        if (code == alias)
                        {
                            int iLeftParen = sql.IndexOf('(') + 1;
                            int iRightParen = sql.LastIndexOf(')');

                            sql = sql.Substring(iLeftParen, sql.Length - iLeftParen - (sql.Length - iRightParen));
                            _subSelectQuery = sql;
                            _selectParent = "";
                            return;
                        }
                    }
                }
                else
                {
                    int iLeftParen = sql.IndexOf('(') + 1;
                    int iRightParen = sql.LastIndexOf(')');

                    string beginColumns = sql.Substring(iLeftParen, sql.Length - iLeftParen - (sql.Length - iRightParen));
                }


                // matches[1] is the second SELECT. The search for ') AS' starts there, so the
                // inner query ends at the first such ')' after it. The alias pattern allows only
                // letters, digits and underscores inside its brackets.
                int subSelectStart = matches[1].Index;
                regex = new Regex(@"\)\s*" + AS, RegexOptions.Singleline);
                Match match = regex.Match(sql, subSelectStart);
                int subSelectEnd = 0;
                if (match.Success)
                {
                    subSelectEnd = sql.LastIndexOf(')');
                    _subSelectQuery = sql.Substring(subSelectStart, sql.Length - subSelectStart - (sql.Length - match.Index));
                    _selectParent = sql.Substring(0, sql.LastIndexOf('(', subSelectStart));

                    regex = new Regex(@"\[\w*\]",RegexOptions.Singleline);
                    match = regex.Match(sql,subSelectEnd);
                    if (match.Success)
                    {
                        _subselectAlias = match.Value;
                    }

                    return;
                }
            }
            else
            {
                // _sqlCmd already holds the trimmed statement.
                _subSelectQuery = _sqlCmd;
            }
        }

        /// <summary>
        /// Tries TOP n PERCENT, then TOP n, then a plain SELECT followed by whitespace, and throws
        /// if none fits. The greedy Singleline .* runs to the last FROM, and subtracting
        /// "from".Length drops that FROM. Example: "SELECT TOP 5 [A], [B] FROM " gives "[A], [B]".
        /// An empty outer query gives an empty result without throwing.
        /// </summary>
        private void getSelectParentSelectPart(string sql)
        {
            if (sql == "")
            {
                _selectParentSelectPart = "";
                return;
            }
            Regex regex = new Regex(TOP_PERCENT + @"\s*", RegexOptions.Singleline);
            Match match = regex.Match(sql);

            if (match.Success)
            {
                int length = match.Value.Length;
                string topPercent = match.Value;
                regex = new Regex(SELECT + @"\s*" + TOP_PERCENT + @"\s*.*\s*" + FROM, RegexOptions.Singleline);
                match = regex.Match(sql);
                if (match.Success)
                {
                    _selectParentSelectPart = match.Value.Substring(match.Value.IndexOf(topPercent) + topPercent.Length, match.Value.Length - match.Value.IndexOf(topPercent) - topPercent.Length - "from".Length).Trim();
                    return;
                }
            }
            regex = new Regex(TOP + @"\s*", RegexOptions.Singleline);
            match = regex.Match(sql);

            if (match.Success)
            {
                int length = match.Value.Length;
                string top = match.Value;
                regex = new Regex(SELECT + @"\s*" + TOP + @"\s*.*\s*" + FROM, RegexOptions.Singleline);
                match = regex.Match(sql);
                if (match.Success)
                {
                    _selectParentSelectPart = match.Value.Substring(match.Value.IndexOf(top) + top.Length, match.Value.Length - match.Value.IndexOf(top) - top.Length - "from".Length).Trim();
                    return;
                }
            }

            regex = new Regex(SELECT + @"\s", RegexOptions.Singleline);
            match = regex.Match(sql);

            if (match.Success)
            {
                int length = match.Value.Length;
                string select = match.Value;
                regex = new Regex(SELECT + @"\s*.*\s*" + FROM, RegexOptions.Singleline);
                match = regex.Match(sql);
                if (match.Success)
                {
                    _selectParentSelectPart = match.Value.Substring(match.Value.IndexOf(select) + select.Length, match.Value.Length - match.Value.IndexOf(select) - select.Length - "from".Length).Trim();
                    return;
                }
            }

            throw new Exception("Invalid Select Syntax");
        }

        /// <summary>
        /// Same three-step extraction as getSelectParentSelectPart, applied to the inner query. The
        /// list runs to the last FROM anywhere in that text, and DISTINCT stays part of it: "SELECT
        /// DISTINCT [A] FROM [P.T]" gives "DISTINCT [A]".
        /// </summary>
        private void getSelect(string sql)
        {
            Regex regex = new Regex(TOP_PERCENT + @"\s*", RegexOptions.Singleline);
            Match match = regex.Match(sql);

            if (match.Success)
            {
                int length = match.Value.Length;
                string topPercent = match.Value;
                regex = new Regex(SELECT + @"\s*" + TOP_PERCENT + @"\s*.*\s*" + FROM, RegexOptions.Singleline);
                match = regex.Match(sql);
                if (match.Success)
                {
                    _selectPart = match.Value.Substring(match.Value.IndexOf(topPercent) + topPercent.Length, match.Value.Length - match.Value.IndexOf(topPercent) - topPercent.Length - "from".Length).Trim();
                    return;
                }
            }
            regex = new Regex(TOP + @"\s*", RegexOptions.Singleline);
            match = regex.Match(sql);

            if (match.Success)
            {
                int length = match.Value.Length;
                string top = match.Value;
                regex = new Regex(SELECT + @"\s*" + TOP + @"\s*.*\s*" + FROM, RegexOptions.Singleline);
                match = regex.Match(sql);
                if (match.Success)
                {
                    _selectPart = match.Value.Substring(match.Value.IndexOf(top) + top.Length, match.Value.Length - match.Value.IndexOf(top) - top.Length - "from".Length).Trim();
                    return;
                }
            }

            regex = new Regex(SELECT + @"\s", RegexOptions.Singleline);
            match = regex.Match(sql);

            if (match.Success)
            {
                int length = match.Value.Length;
                string select = match.Value;
                regex = new Regex(SELECT + @"\s*.*\s*" + FROM, RegexOptions.Singleline);
                match = regex.Match(sql);
                if (match.Success)
                {
                    _selectPart = match.Value.Substring(match.Value.IndexOf(select) + select.Length, match.Value.Length - match.Value.IndexOf(select) - select.Length - "from".Length).Trim();
                    return;
                }
            }

            throw new Exception("Invalid Select Syntax");
        }

        /// <summary>
        /// Tries FROM followed by WHERE, then GROUP BY, then ORDER BY, then end of text, and keeps
        /// the text between. These patterns lack Singleline, so the dot stops at line breaks. The
        /// clause body must sit on one line, though whitespace around it may include line breaks;
        /// otherwise every attempt fails and the method throws.
        /// </summary>
        private void getFrom(string sql)
        {
            Regex regexFrom = new Regex(FROM + @"\s*.*\s*" + WHERE);
            Match matchFrom = regexFrom.Match(sql);
            if (matchFrom.Success)
            {
                _fromPart = matchFrom.Value.Substring("from".Length, matchFrom.Value.Length - "from".Length - "where".Length).Trim();
                return;
            }
            else
            {
                regexFrom = new Regex(FROM + @"\s*.*\s*" + GROUP); ;
                matchFrom = regexFrom.Match(sql);
                if (matchFrom.Success)
                {
                    // Subtracting "group by".Length (8) fits because the GROUP pattern allows
                    // exactly one space.
                    _fromPart = matchFrom.Value.Substring("from".Length, matchFrom.Value.Length - "from".Length - "group by".Length).Trim();
                    return;
                }
                else
                {
                    regexFrom = new Regex(FROM + @"\s*.*\s*" + ORDER); ;
                    matchFrom = regexFrom.Match(sql);
                    if (matchFrom.Success)
                    {
                        _fromPart = matchFrom.Value.Substring("from".Length, matchFrom.Value.Length - "from".Length - "order by".Length).Trim();
                        return;
                    }
                    else
                    {
                        regexFrom = new Regex(FROM + @"\s*.*\s*$");
                        matchFrom = regexFrom.Match(sql);
                        if (matchFrom.Success)
                        {
                            _fromPart = matchFrom.Value.Substring("from".Length, matchFrom.Value.Length - "from".Length).Trim();
                            return;
                        }
                    }
                }
            }
            throw new Exception("Cannot parse From Part");
        }


        /// <summary>
        /// Tries WHERE up to the last GROUP BY, else up to the last ORDER BY, else to the end.
        /// Example: "WHERE [x]=1 GROUP BY [g] ORDER BY [o]" gives "[x]=1". Without WHERE, the field
        /// keeps its previous value.
        /// </summary>
        private void getWhere(string sql)
        {
            Regex regex = new Regex(WHERE + @"\s*.*\s*" + GROUP, RegexOptions.Singleline);
            Match match = regex.Match(sql);
            if (match.Success)
            {
                _wherePart = match.Value.Substring("where".Length, match.Value.Length - "where".Length - "group by".Length).Trim();
                return;
            }
            else
            {
                regex = new Regex(WHERE + @"\s*.*\s*" + ORDER, RegexOptions.Singleline); ;
                match = regex.Match(sql);
                if (match.Success)
                {
                    _wherePart = match.Value.Substring("where".Length, match.Value.Length - "where".Length - "order by".Length).Trim();
                    return;
                }
                else
                {
                    regex = new Regex(WHERE + @"\s*.*\s*$", RegexOptions.Singleline); ;
                    match = regex.Match(sql);
                    if (match.Success)
                    {
                        _wherePart = match.Value.Substring("where".Length, match.Value.Length - "where".Length).Trim();
                        return;
                    }
                }
            }
        }

        /// <summary>
        /// ORDER BY followed by GROUP BY is tried first, so the body stops before a later GROUP BY.
        /// Otherwise it runs to the end: "... GROUP BY [g] ORDER BY [a] DESC" gives "[a] DESC".
        /// </summary>
        private void getOrder(string sql)
        {
            Regex regex = new Regex(ORDER + @"\s*.*\s*" + GROUP, RegexOptions.Singleline);
            Match match = regex.Match(sql);
            if (match.Success)
            {
                _orderPart = match.Value.Substring("order by".Length, match.Value.Length - "order by".Length - "group by".Length).Trim();
                return;
            }
            else
            {
                regex = new Regex(ORDER + @"\s*.*\s*$", RegexOptions.Singleline); ;
                match = regex.Match(sql);
                if (match.Success)
                {
                    _orderPart = match.Value.Substring("order by".Length, match.Value.Length - "order by".Length).Trim();
                    return;
                }
            }
        }

        /// <summary>
        /// "GROUP BY [g] ORDER BY [o]" gives "[g]". With no later ORDER BY, the body runs to the
        /// end of the text.
        /// </summary>
        private void getGroup(string sql)
        {
            Regex regex = new Regex(GROUP + @"\s*.*\s*" + ORDER, RegexOptions.Singleline);
            Match match = regex.Match(sql);
            if (match.Success)
            {
                _groupPart = match.Value.Substring("group by".Length, match.Value.Length - "group by".Length - "order by".Length).Trim();
                return;
            }
            else
            {
                regex = new Regex(GROUP + @"\s*.*\s*$", RegexOptions.Singleline); ;
                match = regex.Match(sql);
                if (match.Success)
                {
                    _groupPart = match.Value.Substring("group by".Length, match.Value.Length - "group by".Length).Trim();
                    return;
                }
            }
        }

        private void parseSelectStatementIntoColumns()
        {
            if (_selectPart == "")
            {
                throw new Exception("Select Part not valid");
            }

            columnList = new List<String>();
            // Splits on every comma, including commas inside calls such as "ISNULL([a],0)", which
            // then yields two entries.
            columnList.AddRange(_selectPart.Split(','));
        }

        private void parseSelectParentStatementIntoColumns()
        {
            // An empty list rather than null lets convertSelectParent's loop simply do nothing
            // when there is no outer query.
            _selectParentColumns = new List<String>();
            if (_selectParentSelectPart == "")
            {
                return;
            }

            _selectParentColumns.AddRange(_selectParentSelectPart.Split(','));
        }

        /// <summary>
        /// Returns the bracketed text before AS, else the span from the first '[' to the last ']',
        /// else an empty string. Example: " [Desc] AS [Nice]" gives "[Desc]" because the greedy
        /// match backs off to the ']' that AS follows; "[Desc]" alone gives "[Desc]"; an
        /// unbracketed expression gives "".
        /// </summary>
        private string getColumnCode(string column)
        {
            string code = "";
            Regex regex = new Regex(@"\s*\[.*\]\s+" + AS, RegexOptions.Singleline);
            Match match = regex.Match(column);
            if (match.Success)
            {
                code = match.Value.Substring(0, match.Value.Length - "as".Length).Trim();
                return code;
            }
            else
            {
                regex = new Regex(@"\s*\[.*\]", RegexOptions.Singleline);
                match = regex.Match(column);
                if (match.Success)
                {
                    code = match.Value.Trim();
                    return code;
                }
            }
            return code;
        }

        /// <summary>
        /// Returns everything after the first AS-plus-whitespace outside brackets, trimmed, e.g.
        /// "[Desc] AS [Nice]" gives "[Nice]".
        /// </summary>
        private string getColumnAlias(string column)
        {
            string alias = "";
            // The lookahead rejects an AS whose following text reaches ']' before any '['. In
            // "[Was Paid]", the "as" of "Was" is followed by "Paid]", so no alias is found and the
            // result is "".
            Regex regex = new Regex(AS + @"\s+(?![^\[]*\]).*$", RegexOptions.Singleline);
            Match match = regex.Match(column);
            if (match.Success)
            {
                alias = match.Value.Substring("as".Length, match.Value.Length - "as".Length).Trim();
                return alias;
            }
            return alias;
        }

        /// <summary>
        /// Reads the table reference from _fromPart without its alias. "[ABC-X.Orders] AS [t]"
        /// gives "[ABC-X.Orders]". Without AS the result is the span from the first '[' to the last
        /// ']'; with no brackets it is "".
        /// </summary>
        private string getSchemaCode()
        {
            string schemaCode = "";
            Regex regex = new Regex(@"\s*\[.*\]\s*" + AS, RegexOptions.Singleline);
            Match match = regex.Match(_fromPart);
            if (match.Success)
            {
                schemaCode = match.Value.Substring(0, match.Value.Length - "as".Length).Trim();
                return schemaCode;
            }
            else
            {
                schemaCode = "";
                regex = new Regex(@"\s*\[.*\]\s*", RegexOptions.Singleline);
                match = regex.Match(_fromPart);
                if (match.Success)
                {
                    schemaCode = match.Value.Trim();
                    return schemaCode;
                }
            }
            return "";
        }

        /// <summary>
        /// "[ABC-X.Orders] AS [t-A-B_x]" gives "[t-A-B_x]". Without a bracketed AS alias the result
        /// is "".
        /// </summary>
        private string getSchemaAlias()
        {
            string schemaAlias = "";
            Regex regex = new Regex(AS + @"\s+\[.*\]\s*", RegexOptions.Singleline);
            Match match = regex.Match(_fromPart);
            if (match.Success)
            {
                schemaAlias = match.Value.Substring(match.Value.IndexOf('['), match.Value.Length - match.Value.IndexOf('[')).Trim();
                return schemaAlias;
            }
            return "";
        }

        /// <summary>
        /// Takes the text after the first '.' up to the final ']' of the schema code, without those
        /// two characters: "[ABC-X.Orders]" gives "Orders". With no '.' the result is "".
        /// reverseColumnLookup compares this with each listed table's CodeEndUser.
        /// </summary>
        private string getTableCode()
        {
            string schemaCode = getSchemaCode();
            string tableCode = "";
            Regex regex = new Regex(@"\..*\]", RegexOptions.Singleline);
            Match match = regex.Match(schemaCode);
            if (match.Success)
            {
                tableCode = match.Value.Substring(1, match.Value.Length - 2);
            }
            return tableCode;
        }

        /// <summary>
        /// Returns everything after AS and whitespace in _fromPart, trimmed, with brackets kept:
        /// "[P.T] AS [t]" gives "[t]".
        /// </summary>
        private string getTableAlias()
        {
            string tableAlias = "";

            Regex regex = new Regex(AS + @"\s+.*$", RegexOptions.Singleline);
            Match match = regex.Match(_fromPart);
            if (match.Success)
            {
                tableAlias = match.Value.Substring("as".Length, match.Value.Length - "as".Length).Trim();
            }

            return tableAlias;
        }

        /// <summary>
        /// The product code is the schema text from '[' to its last '-', or, without a '-', to its
        /// last '.', without the delimiters. "[ABC-X.Orders]" and "[ABC.Orders]" both give "ABC".
        /// Greedy matching means a '-' in the table part moves the cut: "[ABC.Or-ders]" gives
        /// "ABC.Or".
        /// </summary>
        private string getProductCode()
        {
            string schemaCode = getSchemaCode();
            string productCode = "";
            Regex regex = new Regex(@"\[.*-", RegexOptions.Singleline);
            Match match = regex.Match(schemaCode);
            if (match.Success)
            {
                productCode = match.Value.Substring(1, match.Value.Length - 2);
                return productCode;
            }
            else
            {
                regex = new Regex(@"\[.*\.", RegexOptions.Singleline);
                match = regex.Match(schemaCode);
                if (match.Success)
                {
                    productCode = match.Value.Substring(1, match.Value.Length - 2);
                    return productCode;
                }
            }
            return productCode;
        }

        /// <summary>
        /// Derives the superfield value from the FROM text; reverseColumnLookup uses it only when
        /// there is no WHERE clause. The local superfieldValue shadows the field, which the caller
        /// assigns from the return value.
        /// </summary>
        private string getSuperfieldValue()
        {
            string schemaCode = getSchemaCode();
            string schemaAlias = getSchemaAlias();
            string superfieldValue = "";

            if (schemaAlias != "")
            {
                superfieldValue = "";
                // With an alias, the text from its first '-' to its last '_' or '.' loses both
                // ends and the second '-' piece is taken. "[t-A-B_x]" gives "-A-B_", then "A-B",
                // then "B"; a single piece gives "".
                Regex regex = new Regex(@"-.*[_.]", RegexOptions.Singleline);
                Match match = regex.Match(schemaAlias);

                if (match.Success)
                {
                    superfieldValue = match.Value.Substring(1, match.Value.Length - 2);
                    if (superfieldValue.Split('-').Length > 1)
                    {
                        superfieldValue = superfieldValue.Split('-')[1];
                    }
                    else
                    {
                        superfieldValue = "";
                    }
                }
            }
            else
            {
                superfieldValue = "";
                // Without an alias, the schema code up to its last '.' loses its first and last
                // characters, and the third '-' piece is taken. "[ABC-X-42.Orders]" gives
                // "ABC-X-42", then "42"; fewer than three pieces give "".
                Regex regex = new Regex(@".*\.", RegexOptions.Singleline);
                Match match = regex.Match(schemaCode);

                if (match.Success)
                {
                    superfieldValue = match.Value.Substring(1, match.Value.Length - 2);
                    if (superfieldValue.Split('-').Length > 2)
                    {
                        superfieldValue = superfieldValue.Split('-')[2];
                    }
                    else
                    {
                        superfieldValue = "";
                    }
                }
            }

            return superfieldValue;
        }

        /// <summary>
        /// Every bracket becomes a double quote, so "[Nice]" becomes "Nice" wrapped in double
        /// quotes.
        /// </summary>
        private string fixAliasQuotes(string alias)
        {
            string newAlias = alias.Replace("[", "\"");
            newAlias = newAlias.Replace("]", "\"");
            return newAlias;
        }

        /// <summary>
        /// Strips every bracket, so "[Amount_F12]" becomes "Amount_F12" for comparison with tree
        /// descriptions.
        /// </summary>
        private string removeQuotes(string ident)
        {
            string newIdent = ident.Replace("[", "");
            newIdent = newIdent.Replace("]", "");
            return newIdent;
        }

        /// <summary>
        /// Resolves a bracketed column description to "[codePath]" for the table named in the inner
        /// FROM part. Each call makes three gateway requests: the product's table list, the
        /// mandatory filters, and the field tree. It throws when the product has no tables, when
        /// the table code is not listed, or when the tree request returns feedback.
        /// </summary>
        private string reverseColumnLookup(LsAgCommand20 comm, string column)
        {
            string columnNoQuote = removeQuotes(column);
            string productCode = getProductCode();
            string tableCode = getTableCode();

            csDtoTableList tableList = comm.mConnection.mInternalConnection.AgoraGateway.Fenteno.Table.ListGet(productCode);

            if (tableList.Item == null)
            {
                throw new Exception("Invalid Fenteno code");
            }

            csDtoTableItem table = null;
            for (int i = 0; i < tableList.Item.Length; i++)
            {
                csDtoTableItem tempTable = tableList.Item[i];
                if (tempTable.CodeEndUser == tableCode)
                {
                    table = tempTable;
                    break;
                }
            }
            if (table == null)
            {
                throw new Exception("Invalid Table code");
            }

            csDtoQueryItem query = new csDtoQueryItem(csDtoQuery.LS_QUERY_MODE.LS_UNDEFINED, productCode, "");
            // This sets the shared superfieldCode field as a side effect, and
            // convertSubselectStatement reads it later. The value comes from the FROM text when
            // there is no WHERE, and otherwise from the "[code] = value" term in the WHERE text.
            superfieldCode = getSuperfieldCode(comm, query);

            if (superfieldCode != "")
            {
                if (_wherePart == "")
                {
                    superfieldValue = getSuperfieldValue();
                    query.FilterList.Add(superfieldCode, superfieldValue, "", 0);
                }
                else
                {
                    superfieldValue = getSuperfieldValue(superfieldCode, _wherePart);
                    query.FilterList.Add(superfieldCode, superfieldValue, "", 0);
                }
            }

            query.TableCode = tableCode;
            csDtoTreeList result = null;
            csDtoQueryFeedBackList feedback = comm.mConnection.mInternalConnection.AgoraGateway.Fenteno.Tree.ListGet(ref query, ref result);

            // The loop throws on the first feedback item, so only that item's message is reported.
            if (feedback.Item != null)
            {
                string feedbackString = "";
                for (int i = 0; i < feedback.Item.Length; i++)
                {
                    feedbackString = feedback.Item[i].UserMessage + '\n';
                    throw new Exception(feedbackString);
                }
            }

            List<int> rowIndex = new List<int>();
            string codePath = "";

            // A FIELD node whose description path equals the column is used, and two or more such
            // nodes throw. Otherwise any node whose description path plus '_' plus code path
            // equals the column is used, the last one found if several match. Example:
            // "Amount_F12" matches description path "Amount" with code path "F12", returning
            // "[F12]".
            for (int i = 0; i < result.Item.Length; i++)
            {
                if (result.Item[i].Category == csDtoTree.LS_TREE_NODE_CATEGORY.FIELD && result.Item[i].DescriptionWithPath == columnNoQuote)
                {
                    rowIndex.Add(i);
                }
            }
            if (rowIndex.Count > 1)
            {
                throw new Exception("Ambiguous Column Detected");
            }
            else if (rowIndex.Count == 0)
            {
                for (int i = 0; i < result.Item.Length; i++)
                {
                    if (result.Item[i].DescriptionWithPath + "_" + result.Item[i].CodePath == columnNoQuote)
                    {
                        codePath = result.Item[i].CodePath;
                    }
                }
                if (codePath == "")
                {
                    // Custom column doesn't have an actual column - do nothing
                }
            }
            else
            {
                codePath = result.Item[rowIndex[0]].CodePath;
            }
            // When nothing matches, codePath stays empty and "[]" is returned, which both
            // conversion loops treat as no conversion.
            return "[" + codePath + "]";
        }

        /// <summary>
        /// Returns the code path of the first mandatory filter field for the query's product. The
        /// result is "" when the gateway reports none, returns feedback or throws. Feedback is
        /// turned into an exception that the catch below absorbs, so callers only ever see an empty
        /// code.
        /// </summary>
        private string getSuperfieldCode(LsAgCommand20 comm, csDtoQueryItem query)
        {
            csDtoFieldList superfields = null;
            csDtoQueryFeedBackList feedback = null;
            try
            {
                feedback = comm.mConnection.mInternalConnection.AgoraGateway.Fenteno.Query.MandatoryFiltersGet(query, true, ref superfields);

                if (feedback.Item != null)
                {
                    string feedbackString = "";
                    for (int i = 0; i < feedback.Item.Length; i++)
                    {
                        feedbackString = feedback.Item[i].UserMessage + '\n';
                    }
                    throw new Exception(feedbackString);
                }
                if (superfields == null)
                {
                    return "";
                }
                return superfields.Item[0].CodePath;
            }
            catch (Exception)
            {
                return "";
            }
        }

        /// <summary>
        /// Reads the superfield value from the WHERE text. "[SF1] = 'A42' AND ..." matches "[SF1] =
        /// 'A42' "; the part after '=' is trimmed and loses its quotes, giving "A42". Only the
        /// leading run of letters, digits and underscores is taken. The result is "" when the code
        /// text is absent, and the method throws when the code appears in another form.
        /// </summary>
        private string getSuperfieldValue(string superfieldCode, string whereCode)
        {
            if (whereCode.Contains(superfieldCode))
            {
                // The superfield code is placed into the pattern as is, between escaped brackets.
                Regex regex = new Regex(@"\[" + superfieldCode + @"\]\s*=\s*'*\w*'*\s*");
                Match match = regex.Match(whereCode);
                string superfieldValueFilter = "";
                if (match.Success)
                {
                    superfieldValueFilter = match.Value;
                }
                else
                {
                    throw new Exception("Superfield Filter not found");
                }

                string superfieldValue = superfieldValueFilter.Split('=')[1].Trim();
                superfieldValue = superfieldValue.Replace("'", "");
                return superfieldValue;
            }
            return "";
        }

        /// <summary>
        /// A static form of the lookup for callers that already know the product, table and
        /// superfield. It skips bracket removal and the mandatory-filter request, adds the
        /// superfield filter only for a non-empty code, and returns the bare code path.
        /// </summary>
        public static string reverseColumnLookup(LsAgConnection20 conn, string productCode, string superfieldValue, string superfieldCode, string table, string column)
        {
            csDtoTableList tableList = conn.mInternalConnection.AgoraGateway.Fenteno.Table.ListGet(productCode);

            if (tableList.Item == null)
            {
                throw new Exception("Invalid Fenteno code");
            }

            csDtoTableItem tableItem = null;
            for (int i = 0; i < tableList.Item.Length; i++)
            {
                csDtoTableItem tempTable = tableList.Item[i];
                if (tempTable.CodeEndUser == table)
                {
                    tableItem = tempTable;
                    break;
                }
            }
            if (tableItem == null)
            {
                throw new Exception("Invalid Table code");
            }

            csDtoQueryItem query = new csDtoQueryItem(csDtoQuery.LS_QUERY_MODE.LS_UNDEFINED, productCode, "");

            if (superfieldCode != "")
            {
                query.FilterList.Add(superfieldCode, superfieldValue, "", 0);
            }

            query.TableCode = table;
            csDtoTreeList result = null;
            csDtoQueryFeedBackList feedback = conn.mInternalConnection.AgoraGateway.Fenteno.Tree.ListGet(ref query, ref result);

            if (feedback.Item != null)
            {
                string feedbackString = "";
                for (int i = 0; i < feedback.Item.Length; i++)
                {
                    feedbackString = feedback.Item[i].UserMessage + '\n';
                    throw new Exception(feedbackString);
                }
            }

            List<int> rowIndex = new List<int>();
            string codePath = "";

            // Uses the same matching rules as the instance lookup, but compares the column exactly
            // as given, with any brackets still in place.
            for (int i = 0; i < result.Item.Length; i++)
            {
                if (result.Item[i].Category == csDtoTree.LS_TREE_NODE_CATEGORY.FIELD && result.Item[i].DescriptionWithPath == column)
                {
                    rowIndex.Add(i);
                }
            }

            if (rowIndex.Count > 1)
            {
                throw new Exception("Ambiguous Column Detected");
            }
            else if (rowIndex.Count == 0)
            {
                for (int i = 0; i < result.Item.Length; i++)
                {
                    if (result.Item[i].DescriptionWithPath + "_" + result.Item[i].CodePath == column)
                    {
                        codePath = result.Item[i].CodePath;
                    }
                }
                if (codePath == "")
                {
                    // Custom column doesn't have an actual column - do nothing
                }
            }
            else
            {
                codePath = result.Item[rowIndex[0]].CodePath;
            }
            // Unlike the instance form, no brackets are added, so a column with no match returns
            // "".
            return codePath;
        }
    }
}
