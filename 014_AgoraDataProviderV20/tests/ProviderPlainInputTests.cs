/*
 * Tests the provider on ordinary input, mostly by reaching private members of the SQL rewriter,
 * the connection, parameters and commands through reflection, plus one end-to-end fill against a
 * started local engine. Parsed is the usual entry point: it stores the SQL in the rewriter and
 * runs its parse. After that, Part reads the split pieces, and Set plants fields that later calls
 * such as convertSubselectStatement read. Call finds a method by the exact runtime types of its
 * arguments, so each test passes values typed like the target's parameters. The culture test swaps
 * the thread culture and restores it, and the fill test stops its engine in a finally block.
 */
using System.Data;
using System.Globalization;
using System.Reflection;
using System.Runtime.Serialization;
using System.Threading;
using NUnit.Framework;

namespace Agora.DataProvider.V20.Tests
{
    /// <summary>
    /// The SQL rewrite of AlriVikqlSyntax, the connection string, parameters and the data
    /// adapter on plain input.
    /// </summary>
    [TestFixture, Apartment(ApartmentState.STA)]
    public class ProviderPlainInputTests
    {
        /// <summary>
        /// Covers public and non-public instance members, so private fields and methods are found;
        /// static members are not.
        /// </summary>
        private const BindingFlags ANY = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic;

        private static AlriVikqlSyntax Parsed(string Sql)
        {
            var Syntax = new AlriVikqlSyntax();
            // The property is set before parseCommand runs, because the parse reads this text;
            // parsing first would work on whatever the property held by default.
            typeof(AlriVikqlSyntax).GetProperty("sqlCmd", ANY).SetValue(Syntax, Sql);
            typeof(AlriVikqlSyntax).GetMethod("parseCommand", ANY).Invoke(Syntax, null);
            return Syntax;
        }

        private static object Call(object Target, string Method, params object[] Args)
        {
            // GetMethod matches parameter types exactly: a string argument finds a string
            // parameter, and a null argument is taken as an LsAgCommand20 so
            // convertSubselectStatement can be found with a null command. With no arguments the
            // empty type array finds the parameterless overload.
            return Target.GetType().GetMethod(Method, ANY, null, System.Array.ConvertAll(Args, a => a == null ? typeof(LsAgCommand20) : a.GetType()), null).Invoke(Target, Args);
        }

        private static string Part(AlriVikqlSyntax Syntax, string Field)
        {
            return (string)typeof(AlriVikqlSyntax).GetField(Field, ANY).GetValue(Syntax);
        }

        private static void Set(object Target, string Field, object Value)
        {
            Target.GetType().GetField(Field, ANY).SetValue(Target, Value);
        }

        [Test]
        public void AnOuterSelectWithAFunctionOrTwoColumnsOverOneIsSplit()
        {
            var Syntax = Parsed("SELECT COUNT([a]) AS [n] FROM (SELECT [Name] AS [a] FROM [Vision.Customers]) AS [t]");
            // An outer select over a function keeps its text up to and including FROM as the
            // parent part.
            Assert.That(Part(Syntax, "_selectParent").Trim(), Is.EqualTo("SELECT COUNT([a]) AS [n] FROM"));

            Syntax = Parsed("SELECT [a] AS [A], [b] AS [B] FROM (SELECT [Name] AS [a] FROM [Vision.Customers]) AS [t]");
            // The inner query is stored without its parentheses and without the outer table alias.
            Assert.That(Part(Syntax, "_subSelectQuery").Trim(), Is.EqualTo("SELECT [Name] AS [a] FROM [Vision.Customers]"));
        }

        [Test]
        public void ATableAliasGoesAndTheMandatoryFilterComesBeforeOrderBy()
        {
            var Syntax = Parsed("SELECT * FROM [Vision.Database] AS [t]");
            Call(Syntax, "convertSubselectStatement", (LsAgCommand20)null);
            Assert.That(Part(Syntax, "_subSelectQuery").Trim(), Is.EqualTo("SELECT * FROM [Vision.Database]"));

            Syntax = Parsed("SELECT * FROM [Vision.T] AS [t] ORDER BY [x]");
            Set(Syntax, "superfieldCode", "SF");
            Set(Syntax, "superfieldValue", "V");
            Call(Syntax, "convertSubselectStatement", (LsAgCommand20)null);
            // Doubled spaces are collapsed before comparing, since the rewrite can leave two
            // spaces where it inserts text. The planted code SF and value V become the filter
            // [SF]='V', placed after the table and before ORDER BY.
            Assert.That(Part(Syntax, "_subSelectQuery").Replace("  ", " "), Is.EqualTo("SELECT * FROM [Vision.T] WHERE [SF]='V' ORDER BY [x]"));
        }

        [Test]
        public void AColumnDescriptionWithAsHasNoAliasAndATableWithoutAliasGivesItsFilterValue()
        {
            var Syntax = new AlriVikqlSyntax();
            // An "as" inside the brackets belongs to the column description and yields no alias;
            // only an AS after the closing bracket does.
            Assert.That(Call(Syntax, "getColumnAlias", "[Sales as of today]"), Is.EqualTo(""));
            Assert.That(Call(Syntax, "getColumnAlias", "[Sales as of today] AS [Sales]"), Is.EqualTo("[Sales]"));

            Set(Syntax, "_fromPart", "[Vision-SF-V1.T]");
            // The value is the third hyphen-separated piece of the name before the dot:
            // "[Vision-SF-V1.T]" gives V1.
            Assert.That(Call(Syntax, "getSuperfieldValue"), Is.EqualTo("V1"));
        }

        [Test]
        public void APasswordWithEqualsSignsAndAJapaneseCultureAreKept()
        {
            // No constructor runs, so every field starts at its default and only
            // ParseConnectionString fills it.
            var Con = (InternalConnection)FormatterServices.GetUninitializedObject(typeof(InternalConnection));
            // The password ends in two equals signs, so each pair must be split at its first '='
            // only for the password to stay whole.
            Call(Con, "ParseConnectionString", "URL=LocalClient;USERNAME=ANNA;PASSWORD=c2VjcmV0MQ==;LANGUAGE=ja-JP");
            Assert.That(Con.Password, Is.EqualTo("c2VjcmV0MQ=="));
            // The culture name ja-JP is turned into a language value whose text is JAPANESE.
            Assert.That(typeof(InternalConnection).GetField("mLanguage", ANY).GetValue(Con).ToString(), Is.EqualTo("JAPANESE"));
        }

        [Test]
        public void ADecimalParameterIsWrittenWithAPointAndAddGivesItsIndex()
        {
            var Saved = Thread.CurrentThread.CurrentCulture;
            // German culture writes a comma as the decimal separator, so "1234.5" proves the value
            // is formatted independently of the thread culture.
            Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
            try
            {
                var Param = new LsAgParameter20();
                Param.Value = 1234.5m;
                Assert.That(Call(Param, "FormattedValue"), Is.EqualTo("1234.5"));
            }
            finally
            {
                // Restored in finally so a failed assertion cannot leave the German culture on the
                // thread for later tests.
                Thread.CurrentThread.CurrentCulture = Saved;
            }

            var List = new LsAgParameterCollection20();
            // Add returns the index of the new parameter: 0 for the first and 1 for the second.
            Assert.That(List.Add(new LsAgParameter20()), Is.EqualTo(0));
            Assert.That(List.Add(new LsAgParameter20()), Is.EqualTo(1));
        }

        [Test]
        public void KeysAfterABadFlagAreStillRead()
        {
            var Con = (InternalConnection)FormatterServices.GetUninitializedObject(typeof(InternalConnection));
            // A flag with a value it does not accept does not stop the parse, so the user name
            // after it is still read.
            Call(Con, "ParseConnectionString", "POOLED=yes;USERNAME=ANNA");
            Assert.That(Con.Username, Is.EqualTo("ANNA"));
        }

        [Test]
        public void AValueHoldingAnotherParametersNameIsPutInAsItIs()
        {
            var Cmd = new LsAgCommand20("WHERE [M] = @Mail AND [S] = @Site");
            Cmd.Parameters.Add(new LsAgParameter20 { ParameterName = "Mail", Value = "bob@Site.com" });
            Cmd.Parameters.Add(new LsAgParameter20 { ParameterName = "Site", Value = "Main" });
            // The Mail value contains "@Site"; because the expected text still holds it,
            // substitution must not go on to replace parameter names inside values it has already
            // put in.
            Assert.That(Call(Cmd, "SubstituteParms", Cmd.CommandText), Is.EqualTo("WHERE [M] = 'bob@Site.com' AND [S] = 'Main'"));
        }

        [Test]
        public void AStringHoldingAQuoteMarkerGoesInAsOneLiteral()
        {
            // The markers are dropped and the apostrophe is doubled, and the whole value becomes
            // one quoted literal.
            Assert.That(Call(new LsAgParameter20 { Value = "O'Neil {/qt}Jr{/qt}" }, "FormattedValue"), Is.EqualTo("'O''Neil Jr'"));
            Assert.That(Call(new LsAgParameter20 { Value = "{/^qt}SOUTH" }, "FormattedValue"), Is.EqualTo("'SOUTH'"));
            // Each marker pair delimits its own literal with its apostrophe doubled, and the comma
            // between the pairs stays outside the quotes.
            Assert.That(Call(new LsAgParameter20 { Value = "{/qt}A'{/qt},{/qt}B{/qt}" }, "FormattedValue"), Is.EqualTo("'A''','B'"));
        }

        [Test]
        public void FillPutsOneTableInTheDataSet()
        {
            var S = LocalEngine.Start();
            try
            {
                var Con = LsAgProviderFactory.Instance.CreateConnection();
                Con.ConnectionString = LocalEngine.CONNECTION;
                // Dismissing takes a function, so the Open call is wrapped and returns a dummy 0.
                LocalEngine.Dismissing(() => { Con.Open(); return 0; });
                var Cmd = Con.CreateCommand();
                Cmd.CommandText = "SET QUERYMODE DETAIL_REPORT\nSELECT [Vision.SA_CUSTOMER.CUST_CODE] FROM [Vision.SA_CUSTOMER]";
                var Adapter = LsAgProviderFactory.Instance.CreateDataAdapter();
                Adapter.SelectCommand = Cmd;
                var Set = new DataSet();
                int Rows = Adapter.Fill(Set);
                Assert.That(Set.Tables.Count, Is.EqualTo(1));
                // Fill returns the number of rows it added, which must equal the row count of the
                // single table.
                Assert.That(Rows, Is.EqualTo(Set.Tables[0].Rows.Count));
                // An average is an engine double: a double column that keeps the database's six places.
                Cmd.CommandText = "SET QUERYMODE DETAIL_REPORT\nSELECT AVG([Vision.SA_CUSTOMER.BALANCE]) FROM [Vision.SA_CUSTOMER]";
                Set = new DataSet();
                Adapter.Fill(Set);
                Assert.That(Set.Tables[0].Columns[0].DataType, Is.EqualTo(typeof(double)));
                // The comparison is exact double equality, so any digit beyond the sixth place
                // would make it fail.
                Assert.That(Set.Tables[0].Rows[0][0], Is.EqualTo(520.166667));
            }
            finally
            {
                // Stopped in finally, so the engine ends even when an assertion throws.
                S.Stop();
            }
        }
    }
}
