/*
 * Collects the pre-rendered JSON of each cell in a page-sized grid and writes it, with optional
 * workbook-level data, under a "Calculon" key. Callers fill the grid through Append and then call
 * ToString. The grid size and the start row and column from the constructor are passed straight on
 * to the cell-array writer. Single-page mode and the ReturnSummary flag decide whether ToString
 * writes the summary data (undo/redo, named ranges, prompts), the cell array, or both.
 */
using System;
using System.Linq;
using System.Text;
using Agora.Athena.Datasources;
using Agora.Athena.Formatting;
using Agora.Common.Calculon;
using Agora.Gateway;
namespace Agora.Athena.Render.Web
{
    /// <summary>
    /// This class is used to output the JSON for Calculon
    /// </summary>
    class AthenaWebRenderCalculonJSON
    {
        private int _MaxRow;
        private int _MaxCol;
        private int _RowStart;
        private int _ColStart;
        /// <summary>
        /// One slot per rendered cell, indexed from 0 within the rendered range; slots never filled
        /// by Append stay null.
        /// </summary>
        private String[,] _JSONObjectStrings;

        public AthenaWebRenderCalculonJSON(int NumRows, int NumCols, int RowStart, int ColStart)
            : base()
        {
            _JSONObjectStrings = new String[NumRows, NumCols];
            _MaxRow = NumRows;
            _MaxCol = NumCols;
            _RowStart = RowStart;
            _ColStart = ColStart;
        }
        /// <summary>
        /// Keeps the JSON of the cell at Row, Col of the rendered range (0-based within it).
        /// </summary>
        public void Append(int Row, int Col, String JSON)
        {
            // Row must lie in 0..NumRows-1 and Col in 0..NumCols-1, or the array access throws
            // IndexOutOfRangeException.
            _JSONObjectStrings[Row, Col] = JSON;
        }
        public String ToString(AthenaWebRenderHelper RenderHelper, bool ReturnSummary)
        {
            StringBuilder _SB = new StringBuilder();
            _SB.Append(RenderHelper.HTMLer.JSONObjectKey(0, "Calculon", false, false, true));
            _SB.Append(RenderHelper.HTMLer.JSONObject(false, 0));
            // In single-page mode both this block and the cell array below are written; otherwise
            // ReturnSummary picks exactly one of the two.
            if (RenderHelper.CurrentWB.AthenaOptions.IsSinglePageMode || ReturnSummary)
            {
                _SB.Append(
                    RenderHelper.HTMLer.JSONObjectKey(1, "UndoRedo",
                    RenderHelper.HTMLer.JSONObject(false) +
                        RenderHelper.Typer.AthenaUndoManagerToJSON(RenderHelper.CurrentWB.UndoManager, true, RenderHelper.HTMLer) +
                    RenderHelper.HTMLer.JSONObject(true), 
                    false, true, false, true));
                _SB.Append(
                    RenderHelper.HTMLer.JSONObjectKey(1, "NamedRanges",
                    RenderHelper.HTMLer.JSONObject(false) +
                        RenderHelper.Typer.AthenaNamedRangesToJSON(RenderHelper.CurrentWB.GetNamedRanges(), RenderHelper.CurrentWS.GetNamedRanges(), RenderHelper.HTMLer) +
                    RenderHelper.HTMLer.JSONObject(true), 
                    true, true, false, true));
                _SB.Append(RenderHelper.HTMLer.JSONObjectKey(1, "Prompts", RenderHelper.Typer.AthenaPromptsToJSON(RenderHelper.CurrentWB, RenderHelper.CurrentWS, RenderHelper.HTMLer), true, true, false, true));

            }
            if (RenderHelper.CurrentWB.AthenaOptions.IsSinglePageMode || !ReturnSummary)
            {
                // The final flag repeats the condition of the summary block, so it is true exactly
                // when UndoRedo, NamedRanges and Prompts were written before the cell array.
                _SB.Append(RenderHelper.Typer.CellValueArrayTOJSON(RenderHelper.HTMLer, _JSONObjectStrings, _RowStart, _ColStart, _MaxRow, _MaxCol, RenderHelper.HTMLer.JSONObject(false), RenderHelper.HTMLer.debugTab(2) + RenderHelper.HTMLer.JSONObject(true), 1, (RenderHelper.CurrentWB.AthenaOptions.IsSinglePageMode || ReturnSummary)));
            }
            // Closes the object opened straight after the Calculon key, at the same depth of 0.
            _SB.Append(RenderHelper.HTMLer.JSONObject(true,0));

            return _SB.ToString();
        }
    }
}
