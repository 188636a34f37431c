/*
 * Holds one TextControl that fills the form; TxToHTML shows the form off-screen, loads and saves
 * through GetTextControl, then closes and disposes it.
 */
using System.Windows.Forms;
using TXTextControl;

namespace TxV12ToHTML
{
    /// <summary>
    /// Form that hosts the TextControl used by TxToHTML for loading and saving documents.
    /// </summary>
    public class frmTxText : Form
    {
        private TextControl textControl1;

        public frmTxText()
        {
            InitializeComponent();
        }

        private void InitializeComponent()
        {
            this.textControl1 = new TextControl();
            this.SuspendLayout();
            this.textControl1.Dock = DockStyle.Fill;
            this.textControl1.Name = "textControl1";
            this.Controls.Add(this.textControl1);
            this.Name = "frmTxText";
            this.Text = "frmTxText";
            this.ResumeLayout(false);
        }

        public TextControl GetTextControl()
        {
            return textControl1;
        }
    }
}
