/*
 * Tests the action parameters without a session: an export action gets a file-extension and an
 * export-type setting, and the tests check how the type rewrites the extension, how an unset type
 * is reported and that a yes/no setting reads back from its XML.
 */
using System.Collections.Generic;
using NUnit.Framework;
using Torvodex.onVision.SpreadsheetDialogs.Actions;
using Torvodex.Reporting.Base;
using Torvodex.Reporting.Common;

namespace Torvodex.onVision.SpreadsheetDialogs.Tests
{
    /// <summary>The parameters of spreadsheet actions: export type and file extension, yes/no settings.</summary>
    [TestFixture]
    public class ActionParameterTests
    {
        /// <summary>
        /// Both settings go into the action's Settings, and the export type is handed out through
        /// exportType, so a test can change it and then read the extension back with GetSetting.
        /// </summary>
        private static IAction ExportAction(string extension, out ExportTypeParameter exportType)
        {
            ActionsList list = new ActionsList(null, new EngineContextID(new EngineID(1), new PageID(0)), ActionHolders.Button);
            IAction action = list.CreateAction(ActionTypes.ACTIONTYPE_REPORT, null);
            FileExtensionParameter fileExt = new FileExtensionParameter(action);
            fileExt.Text = extension;
            exportType = new ExportTypeParameter(action);
            action.Settings.Add(fileExt);
            action.Settings.Add(exportType);
            return action;
        }

        [Test]
        public void ChoosingAnExportTypeReplacesAPredefinedExtensionOnly()
        {
            ExportTypeParameter exportType;
            IAction action = ExportAction("html", out exportType);
            // Selection 1 is expected to mean Pdf and, as "html" is a predefined extension, to
            // replace it with the PDF constant.
            exportType.ComboSelection = 1;
            Assert.That(exportType.ExportType, Is.EqualTo(ExportType.Pdf));
            Assert.That(((FileExtensionParameter)action.GetSetting(ParameterTypes.FileExtension)).Text, Is.EqualTo(FileExtensionParameter.PDF));

            // An extension not among the predefined ones, such as "htm5", is expected to stay when
            // the type changes.
            IAction custom = ExportAction("htm5", out exportType);
            exportType.ExportType = ExportType.Excel;
            Assert.That(((FileExtensionParameter)custom.GetSetting(ParameterTypes.FileExtension)).Text, Is.EqualTo("htm5"));
        }

        [Test]
        public void AnUndefinedExportTypeIsReportedAsError()
        {
            ExportTypeParameter exportType;
            ExportAction("pdf", out exportType);
            // The list starts as null, so GetErrorInfo is expected to create it; the type was
            // never set and one error flagged Name is expected.
            List<ErrorInfo> errors = null;
            exportType.GetErrorInfo(ref errors, false);
            Assert.That(errors.Count, Is.EqualTo(1));
            Assert.That(errors[0].Flags, Is.EqualTo(ValueErrorFlags.Name));
        }

        [Test]
        public void AYesNoSettingSurvivesItsXml()
        {
            ShowScrollbarsParameter saved = new ShowScrollbarsParameter(null);
            Assert.That(saved.ComboSelection, Is.EqualTo(0));
            // The test stores selection 1 and expects it to read back as Bool false.
            saved.ComboSelection = 1;
            XmlBuilder builder = new XmlBuilder("Action");
            saved.WriteXml(builder, false);

            // The setting is written as a Parameter element below the Action root, and
            // SelectElement must reach it before ReadXml.
            XmlLoader loader = new XmlLoader(builder.Result);
            Assert.That(loader.SelectElement("Parameter"), Is.True);
            ShowScrollbarsParameter loaded = new ShowScrollbarsParameter(null);
            loaded.ReadXml(loader, false);
            Assert.That(loaded.Bool, Is.False);
        }

        [Test]
        public void AVariableParameterIsNamedVariable()
        {
            Assert.That(new VariableParameter(null).Name, Is.EqualTo("Variable"));
        }
    }
}
