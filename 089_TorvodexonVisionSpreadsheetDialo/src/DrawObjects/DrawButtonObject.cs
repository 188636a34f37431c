using System;
using Torvodex.onVision.SpreadsheetDialogs.Actions;

namespace Torvodex.onVision.ObjectModel.DrawObjects
{
    /// <summary>What a button drawn on a spreadsheet does when clicked.</summary>
    public enum ButtonMode
    {
        NoAction,
        Recalc,
        Jump,
        PickList
    }

    /// <summary>The stored settings of a button draw object.</summary>
    public class DrawButtonData
    {
        private string _name = String.Empty;
        private string _caption = String.Empty;
        private string _pickListDefinition = String.Empty;

        public string Name
        {
            get { return _name; }
            set { _name = value ?? String.Empty; }
        }

        public string Caption
        {
            get { return _caption; }
            set { _caption = value ?? String.Empty; }
        }

        /// <summary>The string-table text the caption is linked to; Guid.Empty for a typed caption.</summary>
        public Guid TextGuid { get; set; }

        public ButtonMode ButtonMode { get; set; }

        /// <summary>The pick list a PickList button shows; empty for the other modes.</summary>
        public string PickListDefinition
        {
            get { return _pickListDefinition; }
            set { _pickListDefinition = value ?? String.Empty; }
        }

        /// <summary>Whether a click also writes the sheet's changed values back to the database.</summary>
        public bool ExecuteWriteback { get; set; }
    }

    /// <summary>
    /// A button drawn on a spreadsheet: its data, the actions of a Jump button and whether the
    /// PickList mode is offered.
    /// </summary>
    public class DrawButtonObject
    {
        private readonly DrawButtonData _data;

        public DrawButtonObject()
            : this(new DrawButtonData())
        {
        }

        public DrawButtonObject(DrawButtonData data)
        {
            _data = data;
            EnablePickListButton = true;
        }

        public DrawButtonData Data
        {
            get { return _data; }
        }

        /// <summary>The actions a Jump button runs; null while none are defined.</summary>
        public ActionsList Actions { get; set; }

        public bool EnablePickListButton { get; set; }
    }
}
