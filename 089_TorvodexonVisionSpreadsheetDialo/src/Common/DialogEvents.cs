using System;

namespace Torvodex.onVision.SpreadsheetDialogs.Common
{
    /// <summary>
    /// A cell area (e.g. "A1:B4") that a dialog hands to the engine for checking; the handler sets Valid.
    /// </summary>
    public class AreaEventArgs : EventArgs
    {
        private readonly string _area;

        public AreaEventArgs(string area)
        {
            _area = area;
            Valid = true;
        }

        public string Area
        {
            get { return _area; }
        }

        public bool Valid { get; set; }
    }

    /// <summary>
    /// Raised by a properties dialog on OK so that each tab checks and stores its values. A tab that
    /// finds an error sets ErrorTab to the index of the tab to show; -1 means all is valid.
    /// </summary>
    public class GetDataEventArgs : EventArgs
    {
        public GetDataEventArgs()
        {
            ErrorTab = -1;
        }

        public int ErrorTab { get; set; }
    }

    public delegate void GetDataDelegate(object sender, GetDataEventArgs e);
}
