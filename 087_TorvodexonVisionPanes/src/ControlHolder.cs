/*
 * Wraps a hosted control in a pane frame with a caption bar and a small close button docked into
 * the caption. The holder only raises events: clicking the caption or moving focus into the hosted
 * control raises Activated while the pane isn't already active, the close button raises Closing,
 * and a caption double click raises ControlDoubleClick. The host decides what follows each event
 * and sets Active, which repaints the caption in the system's active or inactive caption colours.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Torvodex.onVision.Panes
{
    /// <summary>
    /// A docked pane of the main window: a caption with a close button above the hosted control.
    /// Clicking into it activates it; the close button hides it after Closing; a double click on
    /// the caption asks the host to dock or undock it.
    /// </summary>
    internal class ControlHolder : UserControl
    {
        private readonly Label caption;
        private readonly Button close;
        private readonly Control control;
        private bool active;

        public ControlHolder(Control control, string title)
        {
            this.control = control;
            caption = new Label();
            caption.Dock = DockStyle.Top;
            caption.Height = 18;
            caption.Text = title;
            close = new Button();
            close.Text = "x";
            close.Width = 18;
            close.Dock = DockStyle.Right;
            close.Click += delegate { OnClosing(); };
            caption.Controls.Add(close);
            control.Dock = DockStyle.Fill;
            Controls.Add(control);
            // Added after the filling control so the caption, docked Top, takes its strip first
            // and the control fills the rest; WinForms lays out docked controls starting from the
            // last one added.
            Controls.Add(caption);
            caption.DoubleClick += delegate { if (ControlDoubleClick != null) ControlDoubleClick(this, EventArgs.Empty); };
            // The !active check keeps a pane that already has the highlight from raising Activated
            // again on each focus change inside it.
            control.Enter += delegate { if (!active && Activated != null) Activated(this, EventArgs.Empty); };
            caption.Click += delegate { if (!active && Activated != null) Activated(this, EventArgs.Empty); };
            UpdateCaption();
        }

        public new event EventHandler<EventArgs> Activated;
        public event EventHandler<EventArgs> Closing;
        public event EventHandler ControlDoubleClick;

        public Control HostedControl { get { return control; } }

        public string Title
        {
            get { return caption.Text; }
            set { caption.Text = value; }
        }

        public bool Active
        {
            get { return active; }
            set
            {
                // Setting Active raises no event; it only updates the caption colours.
                active = value;
                UpdateCaption();
            }
        }

        private void OnClosing()
        {
            if (Closing != null)
            {
                Closing(this, EventArgs.Empty);
            }
        }

        private void UpdateCaption()
        {
            caption.BackColor = active ? SystemColors.ActiveCaption : SystemColors.InactiveCaption;
            caption.ForeColor = active ? SystemColors.ActiveCaptionText : SystemColors.InactiveCaptionText;
        }
    }
}
