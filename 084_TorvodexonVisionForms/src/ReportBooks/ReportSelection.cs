/*
 * Page lifecycle for the report tree. Loading rebuilds the nodes from ReportBook.Reports in
 * Position order. Validation marks errors on nodes or on the list, and saving deletes queued
 * reports and stores the parameter panel. ApplyMode and the edit properties switch between
 * editable and fixed selection.
 */
using System.Linq;
using System.Windows.Forms;
using Torvodex.Common.ObjectModel;
using AlnoLix.ObjectModel;
using AlnoLix.Tools;
using Torvodex.ListControls;
using Torvodex.onVision.Forms.Resources;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.Common.Exceptions;
using Torvodex.Common.Tools;
using Torvodex.Reporting.Controls;
using Torvodex.Reporting.ObjectModel;
using Torvodex.Reporting.ObjectModel.onVision;

namespace Torvodex.onVision.Forms.ReportBooks
{
    partial class ReportSelection
    {
        /// <summary>
        /// The setter of AllowEditReportSelection reapplies the mode and the toolbar whenever this
        /// changes.
        /// </summary>
        private bool _allowEdit = true;
        #region Properties
        public bool AllowEditReportSelection
        {
            get { return _allowEdit; }
            set 
            {
                _allowEdit = value;
                ApplyMode();
                UpdateToolbar();
            }
        }

        public bool AllowEditReportParameters
        {
            get { return _reportObjectsRanges.AllowEdit; }
            set { _reportObjectsRanges.AllowEdit = value; }
        }
        #endregion  

        #region Content Loading

        protected override string PageCaption
        { get { return Strings.PageReportSelection_Caption; } }

        protected override string PageTitle
        {
            get
            {
                return ForExportTask ? (IsSingleReportMode ? Strings.PageReportSelection_Title_ExportReport : Strings.PageReportSelection_Title_ExportBook)
                                     : (IsSingleReportMode ? Strings.PageReportSelection_Title_PrintReport : Strings.PageReportSelection_Title_PrintBook);
            }
        }

        protected override string PageDescription
        {
            get
            {
                if (IsSingleReportMode)
                    return Strings.PageReportSelection_Description_Report;

                return ForExportTask ? Strings.PageReportSelection_Description_ExportBook : Strings.PageReportSelection_Description_PrintBook;
            }
        }

        protected override HelpIDs HelpContext { get { return HelpIDs.PageReportSelection; } }

        /// <summary>
        /// Sorting is turned off while nodes are added so they stay in Position order, and the
        /// finally block restores it even on failure. parent tracks the last top-level node, and a
        /// child report attaches to it: positions A, B (child), C give B under A.
        /// </summary>
        protected override void LoadContent()
        {
            //Reset the parameters GUI, to prevent its recreation with each added book report
            _reportObjectsRanges.Clear();

            ldReportList.RemoveAll();
            try
            {
                var parent = ldReportList.RootNode;
                ldReportList.SortingOrder = Torvodex.ListControls.SortOrder.None;
                foreach (var report in from IBookReport r in ReportBook.Reports orderby r.Position select r)
                {
                    var node = AddNode(report.IsChild ? parent : ldReportList.RootNode, report);
                    parent.Opened = true;
                    parent = (node.Level == 0) ? node : parent;
                }
            }
            finally
            {
                ldReportList.SortingOrder = Torvodex.ListControls.SortOrder.Ascending;
            }

            if (ldReportList.Count > 0)
            {
                ldReportList.SelectNode(ldReportList.RootNode[0].ID, true, lvReportList.Columns[0].ID);
            }

            UpdateToolbar();
        }

        protected override void UpdateContent()
        {
            UpdateToolbar();
        }
        #endregion

        #region Validation

        /// <summary>
        /// Checks each top-level node: file names outside single-report mode, child reports when
        /// bursting is allowed, invalid or empty filtered parameters, and that a burst report has a
        /// parameter that drives bursting. An empty list fails at once.
        /// </summary>
        protected override bool ValidateContent()
        {
            bool result = true;

            ITreeNodeExt2 burstNode = null;

            if (ldReportList.Count == 0)
            {
                ldReportList.AddError(Strings.Error_ReportBook_NoReport);
                lvReportList.Refresh();
                return false;
            }

            foreach (ITreeNodeExt2 node in ldReportList.RootNode)
            {
                IBookReport report = node.Data<IBookReport>();

                if (!IsSingleReportMode && string.IsNullOrEmpty(report.ReportFileName))
                {
                    node.AddError((int)ColumnIDs.FileName, Strings.Error_ReportBook_EmptyFileName);
                    result = false;
                }

                if (report.Type == BookReportType.BurstReport)
                    burstNode = node;

                if (AllowBursting && node.ChildCount > 0)
                {
                    node.AddError((int)ColumnIDs.Report, Strings.Error_ReportBook_NoChildReportForDynamicDelivery);
                    result = false;
                }

                bool drivesBursting = false;
                foreach (IBookReportParameter parameter in report.Parameters)
                {
                    if (report.Type == BookReportType.BurstReport && parameter.DrivesBursting)
                        drivesBursting = true;

                    if (!parameter.IsValid)
                    {
                        node.AddError((int)ColumnIDs.Report, Strings.Error_ReportBook_InvalidParameter);
                        result = false;
                    }
                    if (parameter.SelectionMode == ParameterSelectionMode.Filtered)
                    {
                        var sel = parameter.Selections;
                        if (sel == null || sel.Selections == null || sel.Selections.Count == 0)
                        {
                            node.AddError((int)ColumnIDs.Report, Strings.Error_ReportBook_EmptyElementSelection);
                            result = false;
                        }
                    }
                }
                if (report.Type == BookReportType.BurstReport && !drivesBursting)
                {
                    node.AddError((int)ColumnIDs.Report, Strings.Error_ReportBook_NoReportParameterToDriveBursting);
                    result = false; 
                }
            }

            // Bursting being allowed must match having a burst node. A mismatch puts the error on
            // the burst node, or on the first node when none exists.
            if (AllowBursting != (burstNode != null))
            {
                result = false;
                if (burstNode != null)
                    burstNode.AddError((int)ColumnIDs.Report, Strings.Error_ReportBook_DynamicReportNotAllowed);
                else
                    (ldReportList.RootNode[0] as ITreeNodeExt2).AddError((int)ColumnIDs.Report, Strings.Error_ReportBook_NoDeliveryReport);
            }

            return result;
        }

        protected override void ClearCustomErrors()
        {
            foreach (ITreeNodeExt2 node in ldReportList.RootNode)
            {
                node.RemoveErrors();
            }

            ldReportList.RemoveError();

            lvReportList.Refresh();
            lvReportList.Update();
        }

        /// <summary>
        /// Removes errors from an edited node, or from the list document when the list itself was
        /// the edited field.
        /// </summary>
        protected override void ClearError(object editedField)
        {
            if (editedField is ITreeNodeExt2)
            {
                (editedField as ITreeNodeExt2).RemoveErrors();
                return;
            }

            if (editedField is ListViewTree)
            {
                (editedField as ListViewTree).UsedDocument.RemoveError();
                return;
            }
        }
        #endregion

        #region Content Saving

        /// <summary>
        /// &amp;&amp; binds tighter than ||, so queued deletions run on a full save in definition
        /// mode, or in any print or export task; otherwise they stay queued.
        /// </summary>
        protected override bool SaveContent(bool fullSave)
        {
            // The standard (full) save operation is executed on the Save button, only. 
            // The verification book saving is executed during parameter driving and the 
            // real execution is prepared using realtime operations, directly in the export
            // and print wizards navigation.
            if (fullSave && IsDefinitionMode || ForPrintTask || ForExportTask)
            {
                foreach (var bookReport in _reportToDelete)
                {
                    bookReport.Delete();
                }
                _reportToDelete.Clear();
            }

            // Store the currently edited parameter GUI
            _reportObjectsRanges.Save();
            return true;
        }
        #endregion

        #region Content Clearing

        /// <summary>
        /// Empties the tree, forgets queued deletions and detaches the parameter panel.
        /// </summary>
        protected override void ClearContent()
        {
            ldReportList.RemoveAll();
            _reportToDelete.Clear();
            _reportObjectsRanges.BookReport = null;
        }
        #endregion

        protected override void SinkFieldChangedEvents()
        {
        }

        /// <summary>
        /// Single-report mode hides the list panel; without edit permission the list allows no node
        /// editing.
        /// </summary>
        protected override void ApplyMode()
        {
            splitContainer.Panel1Collapsed = IsSingleReportMode;
            ldReportList.NodeEditMode = _allowEdit ? EditMode.Add | EditMode.Delete | EditMode.Edit | EditMode.Node_Reorder : EditMode.None;
            _reportObjectsRanges.DefinitionMode = IsDefinitionMode;
        }
    }
}
