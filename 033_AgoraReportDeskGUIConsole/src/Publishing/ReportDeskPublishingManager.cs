/*
 * Keeps a single shared, ordered queue of publishing entries and starts them one by one. Add
 * appends an entry and subscribes to its Updated event. Each entry update is passed on to
 * listeners. Then, if no entry is Publishing or GettingOptions, the first Waiting entry in list
 * order is started. List order therefore sets run order, which MoveUp and MoveDown change.
 * Listeners hear of single-entry changes through Updated and of any change to the list or its
 * order through EntryListUpdated.
 */
using System;
using System.Collections.Generic;

using Agora.ReportDesk.Data;
using Agora.ReportDesk.Common;
using System.Windows.Forms;

namespace Agora.ReportDesk.GUI.Console.Publishing
{
    public class ReportDeskPublishingManager
    {
        private ReportDeskPublishingEntryUpdateHandler _updated;
        public event ReportDeskPublishingEntryUpdateHandler Updated
        {
            add
            {
                _updated += value;
            }
            remove
            {
                _updated -= value;
            }
        }

        private ReportDeskPublishingEntryListUpdateHandler _entryslistupdated;
        public event ReportDeskPublishingEntryListUpdateHandler EntryListUpdated
        {
            add
            {
                _entryslistupdated += value;
            }
            remove
            {
                _entryslistupdated -= value;
            }
        }



        private List<ReportDeskPublishingEntry> _entries = new List<ReportDeskPublishingEntry>();

        /// <summary>
        /// Private, so the static Instance is the only object of this class.
        /// </summary>
        private ReportDeskPublishingManager()
        {
        }

        private void FireUpdated(ReportDeskPublishingEntry entry)
        {
            if (_updated != null)
            {
                _updated(entry);
            }
        }

        private void FireEntryListUpdated()
        {
            if (_entryslistupdated != null)
            {
                _entryslistupdated();
            }
        }

        public int Count
        {
            get
            {
                return _entries.Count;
            }
        }

        /// <summary>
        /// Returns the PercentComplete of the first entry in list order that is GettingOptions or
        /// Publishing. Returns -1 when no entry is active, including when the list is empty.
        /// </summary>
        public int GetPublishingProgress()
        {
            int percentdone = -1;
            for (int i = 0; i < _entries.Count; i++)
            {
                if (_entries[i].PublishingState == ReportDeskPublishingStates.GettingOptions || _entries[i].PublishingState == ReportDeskPublishingStates.Publishing)
                {
                    percentdone = _entries[i].PercentComplete;
                    break;
                }
            }

            return percentdone;
        }

        public ReportDeskPublishingEntry this[int index]
        {
            get
            {
                return _entries[index];
            }
        }

        public void Abort(int index)
        {
            _entries[index].Abort();
        }

        /// <summary>
        /// The new entry goes to the end of the queue. It starts at once only if it is the first
        /// Waiting entry and nothing else is active. For example, with [Finished, Waiting] plus the
        /// new entry, the Waiting entry at index 1 is started, not the new one.
        /// </summary>
        public void Add(ReportDeskNode node, ReportDeskUser user, ReportDeskTreeNode treenode, ReportDeskConsole console, bool republish)
        {
            ReportDeskPublishingEntry entry = new ReportDeskPublishingEntry(node, user, treenode, republish);
            entry.SetConsole(console);
            entry.Updated += new ReportDeskPublishingEntryUpdateHandler(entry_Updated);
            _entries.Add(entry);
            FireEntryListUpdated();

            // Any active entry means the queue is already running, so nothing more is started
            // here.
            for (int i = 0; i < _entries.Count; i++)
            {
                if (_entries[i].PublishingState == ReportDeskPublishingStates.Publishing || _entries[i].PublishingState == ReportDeskPublishingStates.GettingOptions)
                {
                    return;
                }
            }

            for (int i = 0; i < _entries.Count; i++)
            {
                if (_entries[i].PublishingState == ReportDeskPublishingStates.Waiting)
                {
                    _entries[i].Publish();
                    break;
                }
            }
        }

        /// <summary>
        /// Walks backwards so that RemoveAt does not shift entries not yet visited. Only active
        /// entries are aborted; every entry is removed.
        /// </summary>
        public void AbortAll()
        {
            for (int i = _entries.Count - 1; i >= 0; i--)
            {
                if (_entries[i].PublishingState == ReportDeskPublishingStates.GettingOptions || _entries[i].PublishingState == ReportDeskPublishingStates.Publishing)
                {
                    _entries[i].Abort();
                }
                _entries.RemoveAt(i);
            }
        }

        public void Remove(int index)
        {
            // A new delegate for the same method and target compares equal to the one added in
            // Add, so this unsubscribes it.
            _entries[index].Updated -= new ReportDeskPublishingEntryUpdateHandler(entry_Updated);
            _entries.RemoveAt(index);
            FireEntryListUpdated();
        }

        /// <summary>
        /// Runs the same scheduling as Add after every entry update. When the active entry leaves
        /// GettingOptions and Publishing, the next Waiting entry starts.
        /// </summary>
        private void entry_Updated(ReportDeskPublishingEntry entry)
        {
            FireUpdated(entry);

            for (int i = 0; i < _entries.Count; i++)
            {
                if (_entries[i].PublishingState == ReportDeskPublishingStates.Publishing || _entries[i].PublishingState == ReportDeskPublishingStates.GettingOptions)
                {
                    return;
                }
            }

            for (int i = 0; i < _entries.Count; i++)
            {
                if (_entries[i].PublishingState == ReportDeskPublishingStates.Waiting)
                {
                    _entries[i].Publish();
                    break;
                }
            }
        }

        /// <summary>
        /// Index 0 or less is ignored. For index 2, the entry is removed and reinserted at 1,
        /// swapping it with the entry above.
        /// </summary>
        public void MoveUp(int index)
        {
            if (index <= 0)
            {
                return;
            }

            ReportDeskPublishingEntry entry = _entries[index];
            _entries.RemoveAt(index);
            _entries.Insert(index - 1, entry);
            FireEntryListUpdated();
        }

        public void MoveDown(int index)
        {
            // The last index or beyond is ignored, because there is nothing below to swap with.
            if (index >= _entries.Count - 1)
            {
                return;
            }

            ReportDeskPublishingEntry entry = _entries[index];
            _entries.RemoveAt(index);
            _entries.Insert(index + 1, entry);
            FireEntryListUpdated();
        }

        public void CleanUp()
        {
            // Walks backwards for safe removal and keeps only entries not yet Cancelled, Failed or
            // Finished. The list event fires even when nothing was removed.
            for (int i = _entries.Count - 1; i >= 0; i--)
            {
                if (_entries[i].PublishingState == ReportDeskPublishingStates.Cancelled || _entries[i].PublishingState == ReportDeskPublishingStates.Failed || _entries[i].PublishingState == ReportDeskPublishingStates.Finished)
                {
                    _entries.RemoveAt(i);
                }
            }
            FireEntryListUpdated();
        }

        public static ReportDeskPublishingManager Instance = new ReportDeskPublishingManager();
    }
}
