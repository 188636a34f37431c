// Stand-in for the Report Designer's query-designer host (part of the report designer, which
// can't be had here): the contract a custom query designer implements, and a plain window that
// does the designer's part of showing one (connection and command in, toolbar and designer
// control shown, the query text read back).
using System;
using System.Windows.Forms;
using Microsoft.ReportingServices.DataProcessing;

namespace Microsoft.ReportingServices.Interfaces
{
    /// <summary>Raised by a query designer to switch the host's other designer on or off.</summary>
    public delegate void EnableEventHandler(object sender, bool enable);

    /// <summary>A custom query designer for a data extension.</summary>
    public interface IQueryDesigner : IExtension, IDisposable
    {
        IDbCommand Command { get; set; }
        IDbConnection Connection { set; }
        string DesignerQueryString { get; }
        Control QueryDesigner { get; }
        Control ToolBar { get; }
        IServiceProvider ServiceProvider { set; }
        event EnableEventHandler EnableAltDesignerChanged;
        bool InitializeQueryDesigner();
        void OnActivateView();
        void OnDeactivateView();
    }
}

namespace Microsoft.ReportingServices.QueryDesigners
{
    using Microsoft.ReportingServices.Interfaces;

    /// <summary>
    /// The designer's query window: hands the designer its connection and command, shows its
    /// toolbar above its control, and on closing leaves the designer's query in the command.
    /// </summary>
    public class QueryDesignerHost : Form
    {
        private readonly IQueryDesigner m_designer;
        private readonly IDbCommand m_command;

        public QueryDesignerHost(IQueryDesigner designer, IDbConnection connection, IDbCommand command)
        {
            m_designer = designer;
            m_command = command;
            Text = "Query Designer";
            Size = new System.Drawing.Size(900, 650);
            designer.Connection = connection;
            designer.Command = command;
        }

        /// <summary>False when the designer would not start; the window is then not to be shown.</summary>
        public bool Initialize()
        {
            if (!m_designer.InitializeQueryDesigner()) return false;
            Control designerControl = m_designer.QueryDesigner;
            designerControl.Dock = DockStyle.Fill;
            Controls.Add(designerControl);
            Control toolBar = m_designer.ToolBar;
            toolBar.Dock = DockStyle.Top;
            Controls.Add(toolBar);
            m_designer.OnActivateView();
            return true;
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            m_designer.OnDeactivateView();
            m_command.CommandText = m_designer.DesignerQueryString;
            base.OnFormClosing(e);
        }
    }
}
