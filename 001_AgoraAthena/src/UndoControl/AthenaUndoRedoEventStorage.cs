/*
 * Groups the events of one user action under a title so they undo and redo as a unit. Undo walks
 * the list backwards, reversing later changes before the earlier ones they may rely on, and Redo
 * replays in recorded order. Each event is saved after an Int16 type tag. Load passes that tag to
 * AthenaUndoRedoFactory to build the right event class before the event's own data is read.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Agora.Athena.Datasources;
using System.IO;

namespace Agora.Athena.UndoControl
{
    class AthenaUndoRedoEventStorage
    {
        string _title;
        List<AthenaUndoRedoEvent> _events;

        /// <summary>
        /// Builds a group straight from a stream. The list must exist before Load runs.
        /// </summary>
        public AthenaUndoRedoEventStorage(BinaryReader br)
        {
            _events = new List<AthenaUndoRedoEvent>();
            Load(br);
        }

        public AthenaUndoRedoEventStorage(string title)
        {
            _title = title;
            _events = new List<AthenaUndoRedoEvent>();
        }

        public void Add(AthenaUndoRedoEvent undoEvent)
        {
            _events.Add(undoEvent);
        }

        public string Title { get { return _title; } }

        public void Save(BinaryWriter bw)
        {
            bw.Write(_title);
            bw.Write(_events.Count);
            for (int i = 0; i < _events.Count; i++)
            {
                // The tag is written as Int16 and read back with ReadInt16, so the two widths must
                // match.
                bw.Write((Int16)_events[i].Type);
                _events[i].Save(bw);
            }
        }

        public void Load(BinaryReader br)
        {
            // Clears first so that reloading replaces events rather than appending them.
            _events.Clear();
            _title = br.ReadString();
            Int32 c = br.ReadInt32();
            for (int i = 0; i < c; i++)
            {
                _events.Add(AthenaUndoRedoFactory.Load(br, (AthenaUndoRedoTypes)br.ReadInt16()));
            }
        }

        public void Undo(AthenaWorkbook workbook)
        {
            for (int i = _events.Count - 1; i >= 0; i--)
            {
                _events[i].Undo(workbook);
            }
        }

        public void Redo(AthenaWorkbook workbook)
        {
            for (int i = 0; i < _events.Count; i++)
            {
                _events[i].Redo(workbook);
            }
        }

        public int Count { get { return _events.Count; } }

        public AthenaUndoRedoEvent this[int index]
        {
            get
            {
                return _events[index];
            }
        }
    }
}
