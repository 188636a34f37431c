/*
 * Builds a project with two reports directly in the repository tables and checks that a
 * ContextObjectID of type Report or ReportVariable resolves to the right object of the opened
 * project. ProjectWithReports writes the rows and opens the project the way LogIn does. Each test
 * looks the report up first and, for a variable, passes that report as the context. A Guid with no
 * row resolves to null.
 */
using System;
using AlnoLix.ObjectModel;
using AlnoLix.Tree;
using NUnit.Framework;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.SecurityObjectModel;

namespace Torvodex.Reporting.OlapObjectModel.Tests
{
    public partial class SubSystemTests
    {
        /// <summary>
        /// Writes a Guid in its hyphenated form in upper case, the form the inserts below and LogIn
        /// use for every ID column.
        /// </summary>
        private static string Id(Guid id)
        {
            return id.ToString().ToUpper();
        }

        /// <summary>
        /// A project with a report catalog, a folder, a report "Margins" in it with the report
        /// variable "Region", and a second report "Costs" with a variable "Region" of its own.
        /// </summary>
        private static IProject ProjectWithReports(out Guid report, out Guid variable, out Guid otherVariable)
        {
            // Each call gets a fresh name, so projects of earlier tests or runs in the same
            // database don't collide when cos.Projects is indexed by name.
            string name = "Reports " + Guid.NewGuid();
            Guid project = Guid.NewGuid(), catalog = Guid.NewGuid(), folder = Guid.NewGuid(), other = Guid.NewGuid();
            report = Guid.NewGuid();
            variable = Guid.NewGuid();
            otherVariable = Guid.NewGuid();
            Execute(ConnectionString, "INSERT INTO Project (ID, Name, Description, UpgradeVersion, StampStatus, StampVersion) VALUES (@p0, @p1, '', 0, 0, 1)", Id(project), name);
            // The rows chain project → catalog → folder → reports → variables through their ID
            // columns; the catalog's type is the OnVision reporting type's ID.
            Execute(ConnectionString, "INSERT INTO Reporting (ID, IDProject, Name, Type) VALUES (@p0, @p1, 'Finance', @p2)", Id(catalog), Id(project), Id(ExtenderEReportingType.Id(EReportingType.OnVision)));
            Execute(ConnectionString, "INSERT INTO ReportingFolder (ID, IDReporting, Name, IDReportingFolderType) VALUES (@p0, @p1, 'Monthly', @p2)", Id(folder), Id(catalog), Id(ExtenderEReportingFolderType.Id(EReportingFolderType.StandardFolder)));
            // Both reports share @p3, one random report type ID; @p2 is the second report,
            // "Costs".
            Execute(ConnectionString, "INSERT INTO ReportingReport (ID, IDReportingParentFolder, Name, IDReportingReportType) VALUES (@p0, @p1, 'Margins', @p3), (@p2, @p1, 'Costs', @p3)", Id(report), Id(folder), Id(other), Id(Guid.NewGuid()));
            // The first variable belongs to "Margins" (@p1 is report) and the second to "Costs"
            // (@p3 is other); both are named "Region".
            Execute(ConnectionString, "INSERT INTO ReportingReportVariable (ID, IDReportingReport, Name) VALUES (@p0, @p1, 'Region'), (@p2, @p3, 'Region')", Id(variable), Id(report), Id(otherVariable), Id(other));

            Root root = new Root();
            root.Connect(ConnectionString, "admin");
            COSConnection cos = new COSConnection(new Connection(), root);
            new SecuritySubSystem(new SecurityConnection(cos), null);
            return cos.Projects[name];
        }

        [Test]
        public void AReportIsFoundByItsContextObjectID()
        {
            Guid report, variable, otherVariable;
            IProject project = ProjectWithReports(out report, out variable, out otherVariable);

            IContextObject found = new ContextObjectID(ContextObjectType.Report, report).FindContextObject(project);

            Assert.That(found.ContextName, Is.EqualTo("Margins"));
            Assert.That(found.ID.ID, Is.EqualTo(report));
            Assert.That(found.InnerObject, Is.InstanceOf<ReportingReport>());
            // A random Guid has no row, so the lookup gives null rather than throwing.
            Assert.That(new ContextObjectID(ContextObjectType.Report, Guid.NewGuid()).FindContextObject(project), Is.Null);
        }

        [Test]
        public void AReportVariableIsFoundInItsReportsContext()
        {
            Guid report, variable, otherVariable;
            IProject project = ProjectWithReports(out report, out variable, out otherVariable);
            IContextObject margins = new ContextObjectID(ContextObjectType.Report, report).FindContextObject(project);

            // The report found above is passed as the context object for the variable lookup.
            IContextObject found = new ContextObjectID(ContextObjectType.ReportVariable, variable).FindContextObject(project, margins);
            Assert.That(found.ContextName, Is.EqualTo("Region"));
            Assert.That(((DataObjectBase)found.InnerObject).Identification(), Is.EqualTo(variable));
            // Another report's variable is still found among all reports of the project.
            Assert.That(new ContextObjectID(ContextObjectType.ReportVariable, otherVariable).FindContextObject(project, margins).ID.ID, Is.EqualTo(otherVariable));
        }
    }
}
