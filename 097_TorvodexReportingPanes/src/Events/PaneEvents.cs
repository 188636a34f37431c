/*
 * Declares the event-argument types the panes raise and the main window handles: selection,
 * delete, save, settings and scripting requests. The cancel variants carry a Cancel flag that a
 * handler sets and the raiser reads after its handlers return, as ObjectTree does for selection
 * and delete.
 */
using System;
using System.ComponentModel;

using Torvodex.Reporting.ObjectModel.onVision;
using Torvodex.Reporting.Panes.ReportPane;

namespace Torvodex.Reporting.Panes.Events
{
    /// <summary>A node of a pane as its events hand it on: the node type and the object behind it.</summary>
    public class PaneObject
    {
        /// <summary>
        /// Kept as object; InnerObject&lt;T&gt; casts it on each call.
        /// </summary>
        private readonly object innerObject;

        public PaneObject(ReportPaneObjectType type, object innerObject)
        {
            Type = type;
            this.innerObject = innerObject;
        }

        public ReportPaneObjectType Type { get; private set; }

        public TObject InnerObject<TObject>() where TObject : class
        {
            // This is an as-cast, so a wrong type argument or a null object gives null instead of
            // throwing.
            return innerObject as TObject;
        }
    }

    /// <summary>
    /// Carries a PaneObject, not a raw object like the non-generic PaneEventArgs below.
    /// </summary>
    public class PaneEventArgs<T> : EventArgs
    {
        public PaneEventArgs(PaneObject paneObject)
        {
            PaneObject = paneObject;
        }

        public PaneObject PaneObject { get; private set; }
    }

    public class PaneCancelEventArgs<T> : PaneEventArgs<T>
    {
        public PaneCancelEventArgs(PaneObject paneObject)
            : base(paneObject)
        {
        }

        /// <summary>
        /// Starts false, so the event goes ahead unless a handler sets it.
        /// </summary>
        public bool Cancel { get; set; }
    }

    public class PaneEventArgs : EventArgs
    {
        public PaneEventArgs(object currentObject)
        {
            CurrentObject = currentObject;
        }

        public object CurrentObject { get; private set; }
    }

    /// <summary>
    /// Takes Cancel from CancelEventArgs rather than deriving from PaneEventArgs, so it carries any
    /// object, not a PaneObject.
    /// </summary>
    public class PaneCancelEventArgs : CancelEventArgs
    {
        public PaneCancelEventArgs(object currentObject)
        {
            CurrentObject = currentObject;
        }

        public object CurrentObject { get; private set; }
    }

    /// <summary>A tree selection about to move from CurrentObject to NewObject (or its proxy).</summary>
    public class PaneSelectionChangingEventArgs : CancelEventArgs
    {
        public PaneSelectionChangingEventArgs(object currentObject, object newObject, object newObjectProxy)
        {
            CurrentObject = currentObject;
            NewObject = newObject;
            // ObjectTree passes null here and puts the new node's Tag in NewObject.
            NewObjectProxy = newObjectProxy;
        }

        public object CurrentObject { get; private set; }
        public object NewObject { get; private set; }
        public object NewObjectProxy { get; private set; }
    }

    public enum PaneObjectType
    {
        Other,
        List,
        StringHierarchy
    }

    /// <summary>What a deleted list left behind for the open report to update.</summary>
    public class DeletedListInfo
    {
        public DeletedListInfo(string xmlDefinition, Torvodex.List.ListType type)
        {
            // OnVisionDatabasePane passes null here, together with the deleted list's type.
            XmlDefinition = xmlDefinition;
            Type = type;
        }

        public string XmlDefinition { get; private set; }
        public Torvodex.List.ListType Type { get; private set; }
    }

    public class PaneNodeDeletedEventArgs : EventArgs
    {
        public PaneNodeDeletedEventArgs(PaneObjectType paneObjectType, Guid id, object deletedNodeInfo)
        {
            PaneObjectType = paneObjectType;
            ID = id;
            // Left untyped; for a list, the database pane puts a DeletedListInfo in it.
            DeletedNodeInfo = deletedNodeInfo;
        }

        public PaneObjectType PaneObjectType { get; private set; }
        public Guid ID { get; private set; }
        public object DeletedNodeInfo { get; private set; }
    }

    public class PaneAskForSaveReportEventArgs : EventArgs
    {
        public PaneAskForSaveReportEventArgs(IReportBase report)
        {
            Report = report;
        }

        public IReportBase Report { get; private set; }
        /// <summary>
        /// Set by a handler to report whether the report got saved.
        /// </summary>
        public bool ReportSaved { get; set; }
    }

    /// <summary>A pane asks for the settings dialog opened at the page of that control type.</summary>
    public class EditSettingsEventArgs : EventArgs
    {
        public EditSettingsEventArgs(Type controlType)
        {
            // The type of the control whose settings page is wanted, as handed to EditSettings.
            ControlType = controlType;
        }

        public Type ControlType { get; private set; }
    }
}

namespace Torvodex.Reporting.Panes.Events.Scripting
{
    public class ActivateScriptingEventArgs : EventArgs
    {
        public ActivateScriptingEventArgs(bool activate)
        {
            Activate = activate;
        }

        public bool Activate { get; private set; }
    }
}
