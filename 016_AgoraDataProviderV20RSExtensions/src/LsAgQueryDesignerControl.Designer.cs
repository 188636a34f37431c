namespace Agora.DataProvider.V20.RSExtensions
{
    using System;
    using System.ComponentModel;
    using System.Windows.Forms;

    public partial class LsAgQueryDesignerControl : System.Windows.Forms.UserControl
    {
        private System.ComponentModel.IContainer components;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.txtQuery = new System.Windows.Forms.TextBox();
            this.dataGridView1 = new System.Windows.Forms.DataGridView();
            this.cmdExecute = new System.Windows.Forms.Button();
            ((ISupportInitialize) this.dataGridView1).BeginInit();
            base.SuspendLayout();
            this.txtQuery.AcceptsReturn = true;
            this.txtQuery.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.txtQuery.Location = new System.Drawing.Point(0, 0);
            this.txtQuery.Multiline = true;
            this.txtQuery.Name = "txtQuery";
            this.txtQuery.Size = new System.Drawing.Size(0x1b2, 0x7d);
            this.txtQuery.TabIndex = 0;
            this.dataGridView1.AllowUserToAddRows = false;
            this.dataGridView1.AllowUserToDeleteRows = false;
            this.dataGridView1.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.dataGridView1.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridView1.Location = new System.Drawing.Point(0, 0xa4);
            this.dataGridView1.Name = "dataGridView1";
            this.dataGridView1.ReadOnly = true;
            this.dataGridView1.Size = new System.Drawing.Size(0x1b2, 0xcd);
            this.dataGridView1.TabIndex = 1;
            this.cmdExecute.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            this.cmdExecute.Location = new System.Drawing.Point(3, 0x83);
            this.cmdExecute.Name = "cmdExecute";
            this.cmdExecute.Size = new System.Drawing.Size(0x33, 0x1b);
            this.cmdExecute.TabIndex = 2;
            this.cmdExecute.Text = "Test";
            this.cmdExecute.UseVisualStyleBackColor = true;
            this.cmdExecute.Click += new EventHandler(this.cmdExecute_Click);
            base.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            base.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            base.Controls.Add(this.cmdExecute);
            base.Controls.Add(this.dataGridView1);
            base.Controls.Add(this.txtQuery);
            base.Name = "LsAgQueryDesignerControl";
            base.Size = new System.Drawing.Size(0x1b2, 0x171);
            ((ISupportInitialize) this.dataGridView1).EndInit();
            base.ResumeLayout(false);
            base.PerformLayout();
        }

        private System.Windows.Forms.Button cmdExecute;
        private System.Windows.Forms.DataGridView dataGridView1;
        private System.Windows.Forms.TextBox txtQuery;
    }
}
