using System;
using System.Windows.Forms;
using Torvodex.onVision.Application;
using Torvodex.Reporting.Base;

namespace Torvodex.onVision.SpreadsheetDialogs.Sparklines
{
    /// <summary>How a sparkline group draws its values.</summary>
    public enum SparklineType
    {
        Line,
        Column,
        WinLoss
    }

    /// <summary>The changed settings of the selected sparkline group.</summary>
    public class SparklineGroupEventArgs : EventArgs
    {
        private readonly SparklineType _type;

        public SparklineGroupEventArgs(SparklineType type)
        {
            _type = type;
        }

        public SparklineType Type
        {
            get { return _type; }
        }
    }

    /// <summary>What the host of a sparkline toolbar offers it (the native toolbar helper).</summary>
    public interface ISparklineToolBarCallbacks
    {
    }

    /// <summary>The floating tool window a spreadsheet toolbar is shown in.</summary>
    public class ToolbarForm : Form
    {
        public ToolbarForm()
        {
            FormBorderStyle = FormBorderStyle.FixedToolWindow;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.Manual;
        }
    }

    /// <summary>
    /// The floating toolbar of the selected sparkline group: choosing a type raises
    /// SparklineModelChanged, the delete button DeleteSparkline.
    /// </summary>
    public class SparklineToolbar : UserControl
    {
        private readonly ISparklineToolBarCallbacks _callbacks;
        private readonly OVSession _session;
        private readonly EngineContextID _engineContext;
        private readonly ToolStrip _toolStrip = new ToolStrip();

        public event EventHandler<SparklineGroupEventArgs> SparklineModelChanged;
        public event EventHandler DeleteSparkline;

        public SparklineToolbar(ISparklineToolBarCallbacks callbacks, OVSession session, EngineContextID engineContext)
        {
            _callbacks = callbacks;
            _session = session;
            _engineContext = engineContext;

            _toolStrip.GripStyle = ToolStripGripStyle.Hidden;
            _toolStrip.Dock = DockStyle.Fill;
            foreach (SparklineType type in Enum.GetValues(typeof(SparklineType)))
            {
                ToolStripButton button = new ToolStripButton(type.ToString());
                button.Tag = type;
                button.Click += new EventHandler(OnTypeClick);
                _toolStrip.Items.Add(button);
            }
            _toolStrip.Items.Add(new ToolStripSeparator());
            ToolStripButton delete = new ToolStripButton("Delete");
            delete.Click += new EventHandler(OnDeleteClick);
            _toolStrip.Items.Add(delete);

            Controls.Add(_toolStrip);
            Size = new System.Drawing.Size(260, 28);
        }

        public ToolStrip ToolStrip
        {
            get { return _toolStrip; }
        }

        private void OnTypeClick(object sender, EventArgs e)
        {
            if (SparklineModelChanged != null)
                SparklineModelChanged(this, new SparklineGroupEventArgs((SparklineType)((ToolStripItem)sender).Tag));
        }

        private void OnDeleteClick(object sender, EventArgs e)
        {
            if (DeleteSparkline != null)
                DeleteSparkline(this, EventArgs.Empty);
        }
    }
}

namespace Torvodex.onVision.SpreadsheetDialogs.Sparklines.Wizard
{
    /// <summary>What the host of the sparkline wizard offers it (the native wizard callbacks).</summary>
    public interface ISparklineWizardCallbacks
    {
    }
}
