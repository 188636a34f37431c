/*
 * Checks the MDX that ViewExecutor builds from a small Sales view against a test OlapServer that
 * knows five members and keeps the queries it is sent. SalesView puts Amount on columns, all of
 * Product on rows and one Time member in the slicer. Each test changes one thing, such as a second
 * slicer member, null suppression or unknown members, then checks the query text or the cleaned
 * view. Executor makes a fresh executor over an ObjectModelRoot built on the test Application.
 */
using System;
using System.Collections.Generic;
using NUnit.Framework;
using Torvodex.List.Executor.ListObjectModel;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.DatabaseInterfaces;
using Torvodex.Reporting.DatabaseObjectModel.Olap;
using Torvodex.Reporting.ViewExecutor.ViewObjectModel;

namespace Torvodex.Reporting.ViewExecutor.Tests
{
    [TestFixture]
    public class ViewToMdxTests
    {
        // The host hands in the application and the OLAP database; these give only what Transform reads.
        private class Application : IApplicationInfo
        {
            public ApplicationType Type { get { return ApplicationType.onVision; } }
            public Version Version { get { return new Version(10, 3, 1, 204); } }
            public string ShortVersion { get { return "10.3"; } }
            public string LongVersion { get { return "10.3.1.204"; } }
            public string Path { get { return "."; } }
            public string RegistryRoot { get { return ApplicationInfoHelper.RegistryRoot(ApplicationType.onVision); } }
        }

        private static OlapServer.OlapServer Database(ProviderType provider, ServerVersion version)
        {
            // Provider and server version are chosen per test, since the MDX that is sent depends
            // on them.
            var server = new OlapServer.OlapServer(new DatabaseDescriptor(provider, version));
            // The members the server knows; [Product].[Gone] and [Time].[1999] are absent so the
            // cleanup test can find them.
            foreach (string member in new[] { "[Measures].[Amount]", "[Product].[A]", "[Product].[B]", "[Time].[2023]", "[Time].[2024]" })
                server.AddMember("Sales", member);
            return server;
        }

        private static DrilledList List(string hierarchy, params string[] members)
        {
            var list = new ServerListModel { HierarchyUName = new TypedString(hierarchy), Alias = new TypedString("Sales") };
            // Called with no members, as for rows, the list stands for the whole hierarchy, which
            // the first expected query shows as {[Product].Members}.
            list.SimpleSet = new SimpleSet { StructureSelection = new StructureSelection { Members = new List<string>(members) } };
            return new DrilledList { ServerList = list };
        }

        private static View SalesView()
        {
            var view = new View();
            view.ViewDefinition.CubeUName = "Sales";
            var columns = new Axis { AxisType = AxisType.Columns };
            columns.DrilledLists.Add(List("[Measures]", "[Measures].[Amount]"));
            var rows = new Axis { AxisType = AxisType.Rows };
            rows.DrilledLists.Add(List("[Product]"));
            view.ViewDefinition.Axes.Add(columns);
            view.ViewDefinition.Axes.Add(rows);
            // The slicer's list gives only the hierarchy; its members come from SelectedMembers.
            var slicer = new Slicer { ServerList = new ServerListModel { HierarchyUName = new TypedString("[Time]") } };
            slicer.SelectedMembers.Add("[Time].[2024]");
            view.ViewDefinition.Slicers.Add(slicer);
            return view;
        }

        private static IViewExecutor Executor()
        {
            return new Torvodex.Reporting.ViewExecutor.ViewExecutor(new ObjectModelRoot(new Application(), null));
        }

        [Test]
        public void ViewBecomesSelectOverListSetsWithSlicer()
        {
            string mdx = Executor().Transform(SalesView(), Database(ProviderType.AS, ServerVersion.AS2008), false, false);
            // The expected text is matched exactly, spacing included. Lists are numbered in axis
            // order, so the columns list becomes [__List1] and the rows list [__List2].
            Assert.AreEqual("WITH  SET [__List1] AS '{[Measures].[Amount]}'  SET [__List2] AS '{[Product].Members}'   " +
                "SET [____Columns] as' {[__List1]} '   SET [____Rows] as' {[__List2]} ' " +
                "SELECT [____Columns]  on columns, [____Rows]  on rows FROM  [Sales]WHERE ( [Time].[2024]  )  " +
                "CELL PROPERTIES formatted_value,value ", mdx);
        }

        [Test]
        public void SeveralSlicerMembersAreAggregatedIntoOneMember()
        {
            View view = SalesView();
            ((Slicer)view.ViewDefinition.Slicers[0]).SelectedMembers.Add("[Time].[2023]");
            string mdx = Executor().Transform(view, Database(ProviderType.AS, ServerVersion.AS2008), false, false);
            // Two slicer members become one calculated member that aggregates them in the order
            // they were selected, and the WHERE clause then names that member.
            StringAssert.Contains("Member [Time].[Multiple Selection] as'Aggregate({[Time].[2024], [Time].[2023]})'", mdx);
            StringAssert.Contains("WHERE ( [Time].[Multiple Selection]  )", mdx);
        }

        [Test]
        public void SuppressedAxisUsesNonEmptyOnAnalysisServices2005()
        {
            View view = SalesView();
            ((Axis)view.ViewDefinition.Axes[1]).AxisFilter.NullSuppression = true;
            // AdomdClient with SQL Server 2005 is the case in which null suppression is checked to
            // come out as the NonEmpty function.
            var database = Database(ProviderType.AdomdClient, ServerVersion.SQLServer2005);
            IViewExecutor executor = Executor();
            Assert.IsNotNull(executor.Execute(view, database, false, false, false));
            // Execute sends its query to the test server, which keeps it in Queries for inspection
            // here.
            StringAssert.Contains("NonEmpty(", database.Queries[0]);
            StringAssert.DoesNotContain("Non Empty", database.Queries[0]);
        }

        [Test]
        public void MembersTheServerDoesNotKnowAreRemovedFromTheView()
        {
            View view = SalesView();
            ((DrilledList)((Axis)view.ViewDefinition.Axes[1]).DrilledLists[0]).ServerList.SimpleSet.StructureSelection.Members.AddRange(new[] { "[Product].[A]", "[Product].[Gone]" });
            ((Slicer)view.ViewDefinition.Slicers[0]).SelectedMembers.Add("[Time].[1999]");
            var database = Database(ProviderType.AS, ServerVersion.AS2008);

            var removed = Executor().GetRidOfInvalidMemberUniqueNamesFromView(ref view, database);

            // Unknown names are collected from both the list and the slicer; AreEquivalent ignores
            // their order.
            CollectionAssert.AreEquivalent(new[] { "[Product].[Gone]", "[Time].[1999]" }, removed);
            // The known members stay in the view in their order; only the unknown ones are taken
            // out.
            CollectionAssert.AreEqual(new[] { "[Product].[A]" },
                ((DrilledList)((Axis)view.ViewDefinition.Axes[1]).DrilledLists[0]).ServerList.SimpleSet.StructureSelection.Members);
            CollectionAssert.AreEqual(new[] { "[Time].[2024]" }, ((Slicer)view.ViewDefinition.Slicers[0]).SelectedMembers);
        }
    }
}
