/*
 * Contract for one undoable step. Type and Details describe the step, Undo and Redo apply it to a
 * workbook, and Save and Load write and read it in binary form.
 */
using System;
using Agora.Athena.Datasources;
using System.IO;

namespace Agora.Athena.UndoControl
{
    public interface AthenaUndoRedoEvent
    {
        AthenaUndoRedoTypes Type
        {
            get;
        }
        string Details
        {
            get;
        }

        void Undo(AthenaWorkbook workbook);
        void Redo(AthenaWorkbook workbook);
        void Save(BinaryWriter bw);

        void Load(BinaryReader br);

    }
}
