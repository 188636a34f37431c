using Torvodex.ListControls;
using Torvodex.Reporting.Controls;
namespace Torvodex.onVision.Forms.ReportBooks
{
    partial class ReportSelection
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.ldReportList = new ListDocTree();
            this.splitContainer = new System.Windows.Forms.SplitContainer();
            this.lvReportList = new ListViewTree();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer)).BeginInit();
            this.splitContainer.Panel1.SuspendLayout();
            this.splitContainer.SuspendLayout();
            this.SuspendLayout();
            // 
            // ldReportList
            // 
            this.ldReportList.AllowColumnEdit = true;
            this.ldReportList.AllowNodeAdding = true;
            this.ldReportList.AllowNodeDeleting = true;
            this.ldReportList.AllowSubControls = true;
            this.ldReportList.DataBufferSize = -1;
            this.ldReportList.NodeEditMode = ((Torvodex.ListControls.EditMode)((((Torvodex.ListControls.EditMode.Add
                        | Torvodex.ListControls.EditMode.Edit)
                        | Torvodex.ListControls.EditMode.Delete)
                        | Torvodex.ListControls.EditMode.Subcontrol)
                        | Torvodex.ListControls.EditMode.Node_Reorder));
            this.ldReportList.ShowChildrensOfInvisibleNode = false;
            this.ldReportList.SortingComparer = null;
            this.ldReportList.SortingMode = Torvodex.ListControls.SortMode.Ascending;
            // 
            // splitContainer
            // 
            this.splitContainer.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.splitContainer.Location = new System.Drawing.Point(4, 4);
            this.splitContainer.Name = "splitContainer";
            this.splitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // splitContainer.Panel1
            // 
            this.splitContainer.Panel1.Controls.Add(this.lvReportList);
            this.splitContainer.Size = new System.Drawing.Size(592, 442);
            this.splitContainer.SplitterDistance = 221;
            this.splitContainer.TabIndex = 0;
            // 
            // lvReportList
            // 
            this.lvReportList.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lvReportList.FitLastColumn = true;
            this.lvReportList.Header = true;
            this.lvReportList.HelpIcons = false;
            this.lvReportList.HorizontalScrollBar = false;
            this.lvReportList.InitialIndent = 3;
            this.lvReportList.Location = new System.Drawing.Point(0, 0);
            this.lvReportList.Name = "lvReportList";
            this.lvReportList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended;
            this.lvReportList.Size = new System.Drawing.Size(592, 221);
            this.lvReportList.TabIndex = 0;
            this.lvReportList.Text = "listViewTree1";
            this.lvReportList.TreeLinesForRootItem = false;
            // 
            // ReportSelection
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.splitContainer);
            this.Name = "ReportSelection";
            this.Size = new System.Drawing.Size(600, 450);
            this.splitContainer.Panel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer)).EndInit();
            this.splitContainer.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

        private ListDocTree ldReportList;
        private System.Windows.Forms.SplitContainer splitContainer;
        private ListViewTree lvReportList;
    }
}
