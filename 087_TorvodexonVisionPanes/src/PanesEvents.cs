/*
 * Declares the event-argument types the panes raise and the menu-item callback that UpdateCommand
 * fills, plus a helper that finds the focused control. The arguments carry a pane with its
 * visibility, a pane being docked, a pane with a new title, or a status text with a numeric code.
 * Each argument type sets its values once in its constructor, and they are read-only afterwards.
 */
using System;
using System.Windows.Forms;

namespace Torvodex.onVision.Panes
{
    /// <summary>The host's menu item while OVPanes.UpdateCommand sets its state.</summary>
    public interface IUpdateCommandHandler
    {
        void SetEnable(bool enable);
        void SetCheck(bool check);
        void SetText(string text);
    }

    public class OVPanesPaneEventArgs : EventArgs
    {
        public OVPanesPaneEventArgs(OVPanes.Panes pane, bool visible)
        {
            Pane = pane;
            Visible = visible;
        }

        public OVPanes.Panes Pane { get; private set; }
        public bool Visible { get; private set; }
    }

    public class OVPanesDockingEventArgs : EventArgs
    {
        public OVPanesDockingEventArgs(OVPanes.Panes pane)
        {
            Pane = pane;
        }

        public OVPanes.Panes Pane { get; private set; }
    }

    public class OVPanesSetTitleArgs : EventArgs
    {
        public OVPanesSetTitleArgs(OVPanes.Panes pane, string title)
        {
            Pane = pane;
            Title = title;
        }

        public OVPanes.Panes Pane { get; private set; }
        public string Title { get; private set; }
    }

    public class StatusChangedEventArgs : EventArgs
    {
        public StatusChangedEventArgs(string text, long status)
        {
            Text = text;
            Status = status;
        }

        public string Text { get; private set; }
        public long Status { get; private set; }
    }

    /// <summary>The window that has the keyboard focus in this application.</summary>
    internal static class Win32
    {
        /// <summary>
        /// Starts at Form.ActiveForm and follows ActiveControl down through nested container
        /// controls (a form, then a split container, then a text box) until it reaches a control
        /// that is no container or has no active child. With no active form in this application,
        /// the loop never runs and null is returned.
        /// </summary>
        public static Control GetActiveWindow()
        {
            Form form = Form.ActiveForm;
            Control control = form;
            while (control is ContainerControl && ((ContainerControl)control).ActiveControl != null)
            {
                control = ((ContainerControl)control).ActiveControl;
            }
            return control;
        }
    }
}
