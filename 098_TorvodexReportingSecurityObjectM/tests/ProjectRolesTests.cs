/*
 * Tests that role lookups on the security subsystem return only the roles stored against the
 * project or report catalog asked for. Each test inserts rows through the fixture's Insert helper,
 * adding a fresh suffix to the names so they stay unique in the database the fixture shares. It
 * then opens a new connection with Open and queries by name.
 */
using System;
using System.Linq;
using AlnoLix.ObjectModel;
using AlnoLix.Tree;
using NUnit.Framework;
using Torvodex.Reporting.ObjectModel;

namespace Torvodex.Reporting.SecurityObjectModel.Tests
{
    public partial class SecurityTests
    {
        [Test]
        public void ProjectRolesAreTheProjectsOwn()
        {
            string suffix = Guid.NewGuid().ToString("N");
            Guid project = Insert("Project", "Name", "Budget " + suffix);
            Guid other = Insert("Project", "Name", "Plan " + suffix);
            // The Readers id is kept so the test can check that IRoles can be indexed by Guid as
            // well as enumerated.
            Guid readers = Insert("ProjectOrModelRole", "IDProjectOrModel, Name", project, "Readers");
            Insert("ProjectOrModelRole", "IDProjectOrModel, Name", project, "Writers");
            // A role of the other project, which must not show up among Budget's roles.
            Insert("ProjectOrModelRole", "IDProjectOrModel, Name", other, "Planners");

            COSConnection cos;
            SecuritySubSystem security = Open(out cos);
            // Projects are looked up by name, and the suffix makes that name unique among the rows
            // that earlier tests left behind.
            IRoles roles = security.GetProjectRoles(cos.Projects["Budget " + suffix]);

            Assert.That(roles.Select(r => r.Name), Is.EquivalentTo(new[] { "Readers", "Writers" }));
            Assert.That(roles.Count, Is.EqualTo(2));
            Assert.That(roles[readers].Name, Is.EqualTo("Readers"));
        }

        [Test]
        public void CatalogRolesAreTheCatalogsOwn()
        {
            string suffix = Guid.NewGuid().ToString("N");
            Guid project = Insert("Project", "Name", "Budget " + suffix);
            // The catalog is a Reporting row under the project, and its role is stored through the
            // same IDProjectOrModel column as project roles.
            Guid catalog = Insert("Reporting", "IDProject, Name, Type", project, "Finance", ExtenderEReportingType.Id(EReportingType.OnVision));
            Insert("ProjectOrModelRole", "IDProjectOrModel, Name", catalog, "Report readers");
            Insert("ProjectOrModelRole", "IDProjectOrModel, Name", project, "Readers");

            COSConnection cos;
            SecuritySubSystem security = Open(out cos);
            IReportCatalog finance = ((Project)cos.Projects["Budget " + suffix]).Reportings.Values<IReportCatalog>().Single();

            // Is.EqualTo compares the exact sequence, so the project's own role "Readers" must not
            // leak into the catalog's roles.
            Assert.That(security.GetCatalogRoles(finance).Select(r => r.Name), Is.EqualTo(new[] { "Report readers" }));
        }
    }
}
