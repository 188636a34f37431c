/*
 * Remembers a form's location, size and window state in a WindowMetrics object that subscribers
 * fill on load and store on close. The constructor seeds the size from the form and hooks its
 * Load, Move, Resize and FormClosing events. OnLoad raises LoadState, moves an off-screen
 * coordinate to 0, then applies the data to the form. After that, Move and Resize keep the data
 * current, and FormClosing hands it to SaveState.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
namespace Agora.Common.Base
{
    /// <summary>
    /// <para>Provides the capabilities to remember the size, position and state of a Window class Form.</para>
    /// </summary>
    public class WindowMetricRecorder
    {
        /// <summary>
        /// True while OnLoad sets the form's bounds, so the Move and Resize events this raises
        /// don't rewrite the data.
        /// </summary>
        Boolean _ignoreEvents;
        Form _parent;

        WindowMetrics _data = new WindowMetrics();

        public WindowMetricRecorder(Form parent)
        {
            _data = new WindowMetrics();
            _parent = parent;

            _parent.FormClosing += new FormClosingEventHandler(OnFormClosing);

            _parent.Resize += new System.EventHandler(OnResize);
            _parent.Move += new System.EventHandler(OnMove);
            _parent.Load += new EventHandler(OnLoad);

            _data.Size = _parent.Size;
        }

        /// <summary>
        /// Data is passed by ref, so a handler may swap in a whole new WindowMetrics object.
        /// </summary>
        public delegate void WindowStateDelegate(Object sender, ref WindowMetrics data);

        public event WindowStateDelegate LoadState;
        public event WindowStateDelegate SaveState;

        private void OnFormClosing(Object sender, FormClosingEventArgs e)
        {
            SaveState(this, ref _data);
        }
        private void OnLoad(Object sender, EventArgs e)
        {
            LoadState(this, ref _data);
            try
            {
                // An off-screen coordinate is clamped to 0 per axis on its own; the working area
                // is measured on the screen that holds the saved location.
                if (!(_data.Location.Y >= Screen.GetWorkingArea(_data.Location).Top& _data.Location.Y <= Screen.GetWorkingArea(_data.Location).Bottom))
                    _data.Location = new Point(_data.Location.X, 0); //Don't restore if out of bounds
                if (!(_data.Location.X >= Screen.GetWorkingArea(_data.Location).Left & _data.Location.X <= Screen.GetWorkingArea(_data.Location).Right)) _data.Location = new Point(0, _data.Location.Y); //Don't restore if out of bounds
                _ignoreEvents = true;
                _parent.Location = _data.Location;
                _parent.Size = _data.Size;
                if (_data.WindowState ==FormWindowState.Minimized) _data.WindowState = FormWindowState.Normal;
                _parent.WindowState = _data.WindowState;

            }
            finally
            {
                _ignoreEvents = false;
            }


        }
        private void OnMove(Object sender, EventArgs e)
        {

            if (_ignoreEvents) return;
            // Only a Normal window's location is stored, so after maximizing the restore position
            // survives; the state is stored on every move.
            if (_parent.WindowState == FormWindowState.Normal)
            {
                _data.Location = _parent.Location;
            }
            _data.WindowState = _parent.WindowState;

        }
        private void OnResize(Object sender, EventArgs e)
        {
            if (_ignoreEvents) return;
            if (_parent.WindowState == FormWindowState.Normal)
            {
                _data.Size = _parent.Size;
            }

        }
    }
}
