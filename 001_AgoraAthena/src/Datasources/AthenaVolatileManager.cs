/*
 * Keeps a workbook's list of volatile cells so they can all be marked dirty at once, and persists
 * that list. FlagAsDirty calls FlagAsDirtyRecr on each cell in insertion order. Save writes the
 * count and then one sheet-ID/row/column triple per cell. Load reads the same layout, resolves
 * each triple through the given workbook and appends the result to any cells already listed.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data.SqlClient;
using System.IO;

namespace Agora.Athena.Datasources {
    /// <summary>
    /// Class to manage volatile cells in the workbook 
    /// </summary>
    public class AthenaVolatileManager {
        private List<AthenaCell> _volatileCells = new List<AthenaCell>();
        private AthenaWorkbook _workbook;

        /// <summary>Add a cell to the Volatile List</summary>
        public void Add(AthenaCell cell) {
            // Duplicates are not checked, so a cell added twice is flagged and saved twice, and
            // Remove takes out only its first occurrence.
            _volatileCells.Add(cell);
        }

        /// <summary>Remove a cell to the Volatile List</summary>
        public void Remove(AthenaCell cell) {
            _volatileCells.Remove(cell);
        }

        public AthenaVolatileManager(AthenaWorkbook workbook) {
            _workbook = workbook;
        }

        public void FlagAsDirty() {
            for (int i = 0; i < _volatileCells.Count; i++) {
                _volatileCells[i].FlagAsDirtyRecr();
            }
        }

        public void Clear() {
            _volatileCells.Clear();
        }

        public int Count {
            get {
                return _volatileCells.Count;
            }
        }

        public AthenaCell this[int index] {
            get {
                return _volatileCells[index];
            }
        }

        /// <summary>
        /// The field order here (sheet ID, row, column) must match the order in which Load reads
        /// them.
        /// </summary>
        public void Save(BinaryWriter bw) {
            bw.Write(_volatileCells.Count);
            for (int i = 0; i < _volatileCells.Count; i++) {
                bw.Write(_volatileCells[i].Sheet.SheetID);
                bw.Write(_volatileCells[i].Row);
                bw.Write(_volatileCells[i].Column);
            }
        }

        /// <summary>
        /// Cells are resolved through the workbook argument rather than the one passed to the
        /// constructor.
        /// </summary>
        public void Load(BinaryReader br, AthenaWorkbook workbook) {
            int count = br.ReadInt32();
            for (int i = 0; i < count; i++) {
                int sheetID = br.ReadInt32();
                int row = br.ReadInt32();
                int column = br.ReadInt32();
                _volatileCells.Add(workbook.GetSheet(sheetID).GetCellAt(row, column));
            }
        }
    }

}
