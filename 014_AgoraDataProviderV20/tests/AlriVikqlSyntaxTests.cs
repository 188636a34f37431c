using System.Reflection;
using NUnit.Framework;

namespace Agora.DataProvider.V20.Tests
{
    /// <summary>
    /// The split that AlriVikqlSyntax.parseCommand makes of the analysis tools' SQL: an outer
    /// SELECT over one sub-select keeps its parent part and the sub-select, and an outer SELECT
    /// that only renames columns to themselves is dropped for its sub-select.
    /// </summary>
    [TestFixture]
    public class AlriVikqlSyntaxTests
    {
        private const BindingFlags ANY = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic;

        private static AlriVikqlSyntax Parsed(string Sql)
        {
            var Syntax = new AlriVikqlSyntax();
            typeof(AlriVikqlSyntax).GetProperty("sqlCmd", ANY).SetValue(Syntax, Sql);
            typeof(AlriVikqlSyntax).GetMethod("parseCommand", ANY).Invoke(Syntax, null);
            return Syntax;
        }

        private static string Part(AlriVikqlSyntax Syntax, string Field)
        {
            return (string)typeof(AlriVikqlSyntax).GetField(Field, ANY).GetValue(Syntax);
        }

        [Test]
        public void AnOuterSelectOverOneSubSelectIsSplit()
        {
            var Syntax = Parsed("SELECT [a] AS [A], [b] AS [B] FROM (SELECT [Customer code] AS [a], [Name] AS [b] FROM [Vision.Customers] WHERE [Region] = 'NORTH') AS [t]");
            Assert.That(new[] { Part(Syntax, "_selectParent").Trim(), Part(Syntax, "_subSelectQuery").Trim(), Part(Syntax, "_subselectAlias") },
                        Is.EqualTo(new[] { "SELECT [a] AS [A], [b] AS [B] FROM", "SELECT [Customer code] AS [a], [Name] AS [b] FROM [Vision.Customers] WHERE [Region] = 'NORTH'", "[t]" }));
            Assert.That(new[] { Part(Syntax, "_fromPart").Trim(), Part(Syntax, "_wherePart").Trim() }, Is.EqualTo(new[] { "[Vision.Customers]", "[Region] = 'NORTH'" }));

            Syntax = Parsed("SELECT [t].[a], [b] AS [b], [c] FROM (SELECT [Name] AS [b] FROM [Vision.Customers]) AS [t]");
            Assert.That(new[] { Part(Syntax, "_selectParent"), Part(Syntax, "_subSelectQuery").Trim() }, Is.EqualTo(new[] { "", "SELECT [Name] AS [b] FROM [Vision.Customers]" }));

            Syntax = Parsed("SELECT [Name] FROM [Vision.Customers]");
            Assert.That(new[] { Part(Syntax, "_selectParent"), Part(Syntax, "_subSelectQuery") }, Is.EqualTo(new[] { "", "SELECT [Name] FROM [Vision.Customers]" }));
        }
    }
}
