using System;
using System.Windows.Forms;
using Agora.CommonUI;

namespace Agora.Setup
{
    /// <summary>
    /// Shows the installed Fenteno/Alrivik schemas through the common FentenoUpdatesControl.
    /// </summary>
    public class frmUpdateAlrivik : Form
    {
        private FentenoUpdatesControl ctlUpdates;

        public frmUpdateAlrivik(csAgora oAgora)
        {
            ctlUpdates = new FentenoUpdatesControl();
            ctlUpdates.Dock = DockStyle.Fill;
            Controls.Add(ctlUpdates);
            Size = new System.Drawing.Size(640, 480);
            Text = "Alrivik";
            ctlUpdates.Initialize(ref oAgora);
            Load += new EventHandler(frmUpdateAlrivik_Load);
        }

        private void frmUpdateAlrivik_Load(object sender, EventArgs e)
        {
            ctlUpdates.DisplayInstalledAlrivik();
        }
    }
}
