/*
 * Checks ListTransformer.TransformDataspace against the exact MDX strings it should produce, and
 * checks that a StringListModel survives an XML round trip. Each test builds a Dataspace from Dim
 * entries and runs it through a transformer over a list aliased "Sales" on the "[Product]"
 * hierarchy. Only the provider type and the note and current-member flags change from test to
 * test. The cases cover a plain tuple, crossjoined aggregation, Any expansion, empty members and
 * the SAP provider.
 */
using System.Collections.Generic;
using System.IO;
using System.Xml;
using NUnit.Framework;
using Torvodex.List.Executor.ListObjectModel;
using Torvodex.List.Executor.ListToMdx;
using Torvodex.Reporting.DatabaseInterfaces;

namespace Torvodex.List.Executor.Tests
{
    [TestFixture]
    public class ListToMdxTests
    {
        private static ServerListModel List()
        {
            // The "[Product]" hierarchy set here is what addCurrentMember appends as
            // "[Product].CurrentMember" in the first test.
            return new ServerListModel { Alias = new TypedString("Sales"), HierarchyUName = new TypedString("[Product]") };
        }

        private static Dimension Dim(string hierarchy, DimensionEntryType type, params string[] members)
        {
            var list = new List<TypedString>();
            foreach (string m in members) list.Add(new TypedString(m));
            return new Dimension { HierarchyUName = new TypedString(hierarchy), EntryType = type, Members = list };
        }

        private static string Transform(ProviderType provider, Dataspace ds, bool note, bool current, out List<string> multiple)
        {
            // The server version is Unknown in every test, so any difference between the AS and
            // Sap results comes from the provider type alone.
            var trafo = new ListTransformer(new DatabaseDescriptor(provider, ServerVersion.Unknown), List());
            return trafo.TransformDataspace(ds, note, current, out multiple);
        }

        [Test]
        public void ListDataspaceBecomesTupleWithCurrentMember()
        {
            var ds = new Dataspace();
            ds.Dimensions.Add(Dim("[Time]", DimensionEntryType.Element, "[Time].[2024]"));
            ds.Dimensions.Add(Dim("[Measures]", DimensionEntryType.Element, "[Measures].[Amount]"));
            List<string> multiple;
            // With one member per dimension the result is a plain tuple, and addCurrentMember=true
            // appends the list hierarchy's CurrentMember after ", ".
            Assert.AreEqual("([Time].[2024],[Measures].[Amount], [Product].CurrentMember)",
                Transform(ProviderType.AS, ds, false, true, out multiple));
        }

        [Test]
        public void SeveralMembersAreAggregatedOverCrossjoinedSets()
        {
            var ds = new Dataspace { AggregationFunction = AggregationFunction.Sum };
            ds.Dimensions.Add(Dim("[Time]", DimensionEntryType.Element, "[Time].[2023]", "[Time].[2024]"));
            ds.Dimensions.Add(Dim("[Region]", DimensionEntryType.Element, "[Region].[N]", "[Region].[S]"));
            ds.Dimensions.Add(Dim("[Measures]", DimensionEntryType.Element, "[Measures].[Amount]"));
            List<string> multiple;
            // The two-member dimensions become sets that are crossjoined into Sum's first
            // argument, and the single Measures member becomes the tuple in its second argument.
            Assert.AreEqual("Sum(Crossjoin({[Time].[2023], [Time].[2024]}, {[Region].[N], [Region].[S]}),([Measures].[Amount]))",
                Transform(ProviderType.AS, ds, false, false, out multiple));
        }

        [Test]
        public void AnyGivesOneTuplePerMemberCombination()
        {
            var ds = new Dataspace { AggregationFunction = AggregationFunction.Any };
            ds.Dimensions.Add(Dim("[Time]", DimensionEntryType.Element, "[Time].[2023]", "[Time].[2024]"));
            ds.Dimensions.Add(Dim("[Region]", DimensionEntryType.Element, "[Region].[N]"));
            List<string> multiple;
            // Here hasCellNote=true wraps each tuple in HasNote, and 2 Time members × 1 Region
            // member give two entries; the returned string equals the last entry.
            string last = Transform(ProviderType.AS, ds, true, false, out multiple);
            CollectionAssert.AreEqual(new[] { "HasNote([Time].[2023],[Region].[N])", "HasNote([Time].[2024],[Region].[N])" }, multiple);
            Assert.AreEqual(multiple[1], last);
        }

        [Test]
        public void AnyLeavesOutADimensionWhoseMemberIsEmpty()
        {
            var ds = new Dataspace { AggregationFunction = AggregationFunction.Any };
            ds.Dimensions.Add(Dim("[Time]", DimensionEntryType.Element, "[Time].[2023]", "[Time].[2024]"));
            // A member given as "" differs from a dimension with no members, which is the case
            // tested next; this dimension simply disappears from each tuple.
            ds.Dimensions.Add(Dim("[Region]", DimensionEntryType.Element, ""));
            ds.Dimensions.Add(Dim("[Measures]", DimensionEntryType.Element, "[Measures].[Amount]"));
            List<string> multiple;
            Transform(ProviderType.AS, ds, false, false, out multiple);
            CollectionAssert.AreEqual(new[] { "([Time].[2023],[Measures].[Amount])", "([Time].[2024],[Measures].[Amount])" }, multiple);
        }

        [Test]
        public void EmptyMembersFallBackToCurrentMemberExceptOnSap()
        {
            var ds = new Dataspace();
            // This dimension has no members: on AS it becomes [Time].CurrentMember, on Sap it is
            // dropped, and a dataspace with no dimensions yields "".
            ds.Dimensions.Add(Dim("[Time]", DimensionEntryType.Element));
            ds.Dimensions.Add(Dim("[Region]", DimensionEntryType.Element, "[Region].[N]"));
            List<string> multiple;
            Assert.AreEqual("([Time].CurrentMember,[Region].[N])", Transform(ProviderType.AS, ds, false, false, out multiple));
            Assert.AreEqual("([Region].[N])", Transform(ProviderType.Sap, ds, false, false, out multiple));
            Assert.AreEqual("", Transform(ProviderType.AS, new Dataspace(), false, false, out multiple));
        }

        [Test]
        public void StringListRoundTripsThroughXml()
        {
            var model = new StringListModel { HierarchyUName = new TypedString("[Custom]", Torvodex.List.Executor.ListObjectModel.ValueType.Expression) };
            string xml = model.Serialize();
            // Deserialize is private and static, so the test reaches it through reflection and
            // invokes it with a null target and an XmlTextReader over the serialized text.
            var method = typeof(StringListModel).GetMethod("Deserialize", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Static);
            var back = (StringListModel)method.Invoke(null, new object[] { new XmlTextReader(new StringReader(xml)) });
            // Version is never set on the model, yet it reads back as "1".
            Assert.AreEqual("1", back.Version);
            Assert.AreEqual("[Custom]", back.HierarchyUName.Value);
            Assert.AreEqual(Torvodex.List.Executor.ListObjectModel.ValueType.Expression, back.HierarchyUName.Type);
        }
    }
}
