/*
 * Keeps a bounded history of titled event groups for one workbook and moves a cursor through it
 * for undo and redo. Callers wrap an action in StartLoggingUndos and EndLoggingUndos, and events
 * passed to Add in between collect into the open group. Ending commits a non-empty group, dropping
 * any redo entries past the cursor and the oldest group beyond fifteen. While Undo or Redo replays
 * events, adds are ignored so the changes they make are not logged again.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Agora.Athena.Datasources;
using System.IO;

namespace Agora.Athena.UndoControl
{
    public class AthenaUndoRedoManager
    {
        /// <summary>
        /// Cap on stored groups; committing a sixteenth group drops the oldest.
        /// </summary>
        const int MaxUndos = 15;
        List<AthenaUndoRedoEventStorage> _events = new List<AthenaUndoRedoEventStorage>();
        /// <summary>
        /// Number of groups currently applied. The group at index - 1 is the next undo, and the
        /// group at index is the next redo.
        /// </summary>
        int _index = 0;

        AthenaWorkbook _workbook;
        bool _loggingUndoEvents;
        /// <summary>
        /// Set while history is replayed. It is also settable internally, so other code can
        /// suppress logging.
        /// </summary>
        bool _ignoreAdds;
        AthenaUndoRedoEventStorage _currentUndoEvent;

        internal AthenaUndoRedoManager(AthenaWorkbook workbook)
        {
            _workbook = workbook;
        }

        public void StartLoggingUndos(string title)
        {
            // Starting again while a group is open replaces that group without committing it.
            _currentUndoEvent = new AthenaUndoRedoEventStorage(title);
            _loggingUndoEvents = true;
        }

        public bool IsUndingOrRedoing { get { return _ignoreAdds; } }
        public bool IsLoggingUndoEvents { get { return _loggingUndoEvents; } }

        internal bool IgnoreAdds { get { return _ignoreAdds; } set { _ignoreAdds = value; } }

        internal void Add(AthenaUndoRedoEvent undoEvent)
        {
            // This is checked before the logging flag, so adds made during replay return quietly
            // even when no group is open.
            if (_ignoreAdds)
            {
                return;
            }
            if (!_loggingUndoEvents)
            {
                throw new Exception("Start Logging Undos before Adding an undo event");
            }
            _currentUndoEvent.Add(undoEvent);
        }

        public void EndLoggingUndos()
        {
            if (_loggingUndoEvents)
            {
                // Empty groups are discarded, so an action that changed nothing leaves no undo
                // entry.
                if (_currentUndoEvent.Count > 0)
                {
                    // A new action after undos discards the undone groups. For example, with 5
                    // groups and index 3, the entries at positions 4 and 3 are removed before the
                    // append.
                    for (int i = _events.Count - 1; i >= _index; i--)
                    {
                        _events.RemoveAt(i);
                    }
                    _events.Add(_currentUndoEvent);
                    // One removal is enough because each commit adds one group. For example, 15
                    // groups plus one makes 16, the oldest is removed and index becomes 15.
                    if (_events.Count > MaxUndos)
                    {
                        _events.RemoveAt(0);
                    }
                    _index = _events.Count;
                }
                _currentUndoEvent = null;
            }
            _loggingUndoEvents = false;
        }

        /// <summary>
        /// Measures size by serialising the whole history into memory, so the cost grows with the
        /// history.
        /// </summary>
        public long CalculateStoredDataSize()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);
            Save(bw);

            return ms.Length; 
        }

        public void Save(BinaryWriter bw)
        {
            // Cursor first, then the count and each group, which is the order Load reads.
            bw.Write(_index);
            bw.Write(_events.Count);
            for (int i = 0; i < _events.Count; i++)
            {
                _events[i].Save(bw);
            }
        }

        public void Load(BinaryReader br)
        {
            _events.Clear();
            // The cursor is restored as saved rather than reset, so redo entries survive a round
            // trip.
            _index = br.ReadInt32();
            Int32 c = br.ReadInt32();
            for (int i = 0; i < c; i++)
            {
                _events.Add(new AthenaUndoRedoEventStorage(br));
            }
        }

        /// <summary>
        /// Leaves the open logging group and the logging flag untouched.
        /// </summary>
        internal void Clear()
        {
            _index = 0;
            _events.Clear();
        }

        public string GetDescriptionAt(int index)
        {
            return _events[index].Title;
        }

        public string UndoDescription
        {
            get
            {
                if (_index - 1 < 0)
                {
                    return "";
                }
                else
                {
                    return _events[_index - 1].Title;
                }
            }
        }

        public string RedoDescription
        {
            get
            {
                if (_index >= _events.Count)
                {
                    return "";
                }
                else
                {
                    return _events[_index].Title;
                }
            }
        }

        public bool CanUndo { get { return _index > 0; } }
        public bool CanRedo { get { return _index < _events.Count; } }
        public int Count { get { return _events.Count; } }
        public AthenaUndoRedoEvent GetStoredEventAt(int index, int child) { return _events[index][child]; }
        public int GetStoredEventCountAt(int index) { return _events[index].Count; }

        public int Index { get { return _index; } }

        public void Undo() { Undo(1); }
        /// <summary>
        /// Stops early at the start of history, so asking for more than is available undoes
        /// everything. For example, index 2 with amount 5 undoes two groups and leaves index 0.
        /// </summary>
        public void Undo(int amount)
        {
            if (amount == 0)
            {
                return;
            }
            if (_index < 0)
            {
                return;
            }
            _ignoreAdds = true;
            for (int i = 0; i < amount; i++)
            {
                if (_index - 1 < 0)
                {
                    break;
                }
                _events[_index - 1].Undo(_workbook);
                _index--;
            }
            _ignoreAdds = false;
        }

        public void Redo() { Redo(1); }
        /// <summary>
        /// Mirrors Undo, replaying forward from the cursor until the amount is used up or the end
        /// of history is reached.
        /// </summary>
        public void Redo(int amount)
        {
            if (amount == 0)
            {
                return;
            }
            if (_index >= _events.Count)
            {
                return;
            }
            _ignoreAdds = true;
            for (int i = 0; i < amount; i++)
            {
                if (_index >= _events.Count)
                {
                    break;
                }
                _events[_index].Redo(_workbook);
                _index++;
            }
            _ignoreAdds = false;
        }
    }
}
