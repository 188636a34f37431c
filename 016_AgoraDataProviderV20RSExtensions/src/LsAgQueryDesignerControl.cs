/*
 * Lets a user type a query and run it with the Test button through an assigned LsAgQueryDesigner,
 * showing the returned rows in the read-only grid.
 */
namespace Agora.DataProvider.V20.RSExtensions
{
    using System;
    using System.Windows.Forms;

    public partial class LsAgQueryDesignerControl : UserControl
    {
        private LsAgQueryDesigner designer;

        public LsAgQueryDesignerControl()
        {
            this.InitializeComponent();
            this.Dock = DockStyle.Fill;
        }

        private void cmdExecute_Click(object sender, EventArgs e)
        {
            try
            {
                // An empty box leaves the command's current CommandText as it is, so the last
                // query set on it runs again.
                if (this.txtQuery.Text != "")
                {
                    this.designer.Command.CommandText = this.txtQuery.Text;
                }
                LsAgDataReader20 reader = this.designer.Execute();
                this.dataGridView1.DataSource = reader.Reader2Table();
            }
            catch (Exception exception)
            {
                // Any failure, including a click before Designer is set, ends here as a message
                // box instead of propagating.
                MessageBox.Show(exception.Message);
            }
        }

        public string QueryText
        {
            get
            {
                return this.txtQuery.Text;
            }
            set
            {
                this.txtQuery.Text = value;
            }
        }

        public string GetQueryString()
        {
            return this.QueryText;
        }

        /// <summary>
        /// Write-only, and this control never creates a designer itself, so a caller must assign
        /// one before the Test button can work.
        /// </summary>
        public LsAgQueryDesigner Designer
        {
            set
            {
                this.designer = value;
            }
        }
    }
}
