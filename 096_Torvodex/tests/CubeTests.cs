/*
 * Checks how a logged-in alias turns the stub server's members into a cube model. The Fill hook
 * adds each member under a cube name while the bridge opens the server. The alias then lists
 * cubes, dimensions, measures and hierarchies built from the members' unique names, and answers
 * member lookups.
 */
using System.Linq;
using AlnoLix.ObjectModel;
using NUnit.Framework;
using Torvodex.Olap.ObjectModel;

namespace Torvodex.Reporting.OlapObjectModel.Tests
{
    public partial class SubSystemTests
    {
        [Test]
        public void ALoggedInAliasListsTheServersCubesDimensionsAndHierarchies()
        {
            Callback callback = new Callback();
            // Fill runs inside Bridge.Open, so it has to be set before LogIn; "Sales" gets four
            // members and "Stock" gets one.
            callback.Bridge.Fill = server =>
            {
                foreach (string member in new[] { "[Measures].[Amount]", "[Product].[A]", "[Time].[2024]", "[Time].[2024].[Q1]" })
                    server.AddMember("Sales", member);
                server.AddMember("Stock", "[Store].[Berlin]");
            };
            IProject opened;
            IOlapDatabaseAlias alias = LogIn(callback, out opened) as IOlapDatabaseAlias;

            Assert.That(alias.Cubes.Select(c => c.UniqueName), Is.EquivalentTo(new[] { "Sales", "Stock" }));
            ICube sales = alias.Cubes["Sales"];
            // EqualTo checks order as well, while the cube names above are compared in any order.
            Assert.That(sales.Dimensions.Select(d => d.UniqueName), Is.EqualTo(new[] { "[Product]", "[Time]" }));
            Assert.That(sales.Measures.Select(d => d.UniqueName), Is.EqualTo(new[] { "[Measures]" }));
            IHierarchy time = sales.Dimensions["[Time]"].Hierarchies.Single();
            Assert.That(time.UniqueName, Is.EqualTo("[Time]"));
            Assert.That(sales.Permission, Is.EqualTo(ObjectPermissionAccess.None), "the server's cubes are read-only");

            Assert.That(sales.ValidateMember("[Time].[2024].[Q1]"), Is.True);
            Assert.That(sales.ValidateMember("[Time].[2025]"), Is.False);
            string member, hierarchy;
            Assert.That(sales.GetMemberUNamefromCaption("Q1", out member, out hierarchy), Is.True);
            Assert.That(member + " " + hierarchy, Is.EqualTo("[Time].[2024].[Q1] [Time]"));
        }
    }
}
