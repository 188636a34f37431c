/*
 * Gathers per-page markup for elements placed outside the data table, such as textboxes and sheet
 * images, and deduplicates hidden tooltips so that cells with identical tooltip markup share one
 * ID. Append sends each element either to a running div buffer or to the tooltip list, recording
 * tooltip IDs in a row/column grid. ToDivsString then wraps the buffer and emits the tooltip divs.
 * ToHiddenToolTipsJSONString writes the ID grid, bounded by the highest row and column seen.
 * ReInitForNewPage resets the per-page buffers so the same instance can be reused across pages.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Agora.Athena.Datasources;
using Agora.Athena.Formatting;
using Agora.Gateway;
namespace Agora.Athena.Render.Web
{
    /// <summary>
    /// Used to keep track of TextBoxes and tooltips that are shared across pages
    /// and need to be positioned outside of tables
    /// </summary>
    class AthenaWebRenderPositionedEls
    {
        #region Variables and properties
        /// <summary>
        /// Accumulates the markup of non-tooltip elements in append order; it gets its container
        /// div only in ToDivsString.
        /// </summary>
        private StringBuilder _OutPositionElsDiv = new StringBuilder();
        private StringBuilder _OutPositionElsJSON = new StringBuilder();
        /// <summary>
        /// Holds each distinct tooltip markup once; a tooltip's position in this list is the N in
        /// its "ToolTipN" ID.
        /// </summary>
        private List<String> _HiddenToolTipDivs = new List<String>();
        /// <summary>
        /// Maps each cell to the ID of its tooltip; cells without a tooltip stay null.
        /// </summary>
        private String[,] _HiddenToolTipIDs;
        String _PageStr = "";
        /// <summary>
        /// Highest row and column indices that received a tooltip or image. Both start at 0, so the
        /// JSON grid is at least 1 by 1.
        /// </summary>
        int _MaxRow;
        int _MaxCol;
        #endregion

        #region Constructors
        public AthenaWebRenderPositionedEls(int RowCount, int ColCount, String PageStr): base()
        {
            _HiddenToolTipIDs = new String[RowCount,ColCount];
            _PageStr = PageStr;
        }
        #endregion

        #region Public methods

        /// <summary>
        /// Clears the div buffers and the tooltip list and sets the new page text; the tooltip ID
        /// grid and the max row and column bounds carry over from earlier pages.
        /// </summary>
        public void ReInitForNewPage(String PageStr)
        {
            _PageStr = PageStr;
            _OutPositionElsDiv = new StringBuilder();
            _OutPositionElsJSON = new StringBuilder();
            _HiddenToolTipDivs.Clear();
        }
        /// <summary>
        /// Appends either a tool tip or a positioned element
        /// </summary>
        public void Append(int Row, int Col, String DivString, TextboxTypes ElType)
        {
            if (ElType == TextboxTypes.HiddenTooltip)
            {
                // Example: Append(0,0,A), Append(2,1,B) and Append(3,3,A) give ToolTip0, ToolTip1
                // and ToolTip0, with A and B each stored once.
                if (_HiddenToolTipDivs.Contains(DivString))
                {
                    _HiddenToolTipIDs[Row, Col] = "ToolTip" + _HiddenToolTipDivs.IndexOf(DivString);
                }
                else
                {
                    _HiddenToolTipDivs.Add(DivString);
                    _HiddenToolTipIDs[Row, Col] = "ToolTip" + (_HiddenToolTipDivs.Count - 1);
                }
                // Row and Col must already lie inside the grid given to the constructor, since the
                // ID assignment above indexes it before these bounds are raised.
                if (Row > _MaxRow)
                {
                    _MaxRow = Row;
                }
                if (Col > _MaxCol)
                {
                    _MaxCol = Col;
                }
            }
            else
            {
                _OutPositionElsDiv.Append(DivString);
            }
        }
        /// <summary>
        /// Appends the images of the current sheet
        /// </summary>
        public void AppendSheetImages(AthenaWebRenderHelper RenderHelper)
        {
            Agora.Athena.Datasources.AthenaImage _Image = null;
            for (int i = 0; i < RenderHelper.CurrentWS.ImageCount; i++)
            {
                _Image = RenderHelper.CurrentWS.GetImageAt(i);
                // Passing -1,-1 with type Image sends the wrapped img tag to the div buffer
                // without touching the ID grid; X and Y become the wrapper's position arguments.
                Append(-1, -1, RenderHelper.HTMLer.textboxWrapper(TextboxTypes.Image, "Image" + i, RenderHelper.HTMLer.ImgTag("Image" + i + "Src", "Images/SessionBased/Blah.jpg", _Image.Title, null, _Image.Width, _Image.Height), int.Parse(_Image.X.ToString()), int.Parse(_Image.Y.ToString()), _Image.Width, _Image.Height, 1, null), TextboxTypes.Image);
                // int.Parse on the printed X and Y requires both to print as whole numbers. An
                // image widens the JSON bounds only when its Y and X fall inside the grid's row
                // and column counts.
                if (int.Parse(_Image.Y.ToString()) > _MaxRow && int.Parse(_Image.Y.ToString()) < _HiddenToolTipIDs.GetLength(0))
                {
                    _MaxRow = int.Parse(_Image.Y.ToString());
                }
                if (int.Parse(_Image.X.ToString()) > _MaxCol && int.Parse(_Image.X.ToString()) < _HiddenToolTipIDs.GetLength(1))
                {
                    _MaxCol = int.Parse(_Image.X.ToString());
                }

            }
            _Image = null;
        }
        public String ToDivsString(AthenaWebRenderHelper RenderHelper)
        {
            // Writes the opening wrapper and the tooltip divs into the buffer itself, so call this
            // once per page after every Append.
            _OutPositionElsDiv.Insert(0, RenderHelper.HTMLer.DivTag(0, RenderHelper.HTMLer.newAttributeArray("id=positionedElements" + _PageStr + ",class=positionedElements"), false));
            for (int i = 0; i < _HiddenToolTipDivs.Count; i++)
            {
                // Replacing #ReplaceID# with ToolTip plus the list index gives each div the same
                // ID that Append stored in the grid for the cells using it.
                _OutPositionElsDiv.Append(_HiddenToolTipDivs[i].Replace("#ReplaceID#", "ToolTip" + i));
            }
            _OutPositionElsDiv.Append(RenderHelper.HTMLer.DivTag(true));
            return _OutPositionElsDiv.ToString();
        }

        public String ToPositionedElJSONString(AthenaWebRenderHelper RenderHelper)
        {
            StringBuilder _Out = new StringBuilder();
            _Out.Append(RenderHelper.HTMLer.JSONObjectKey(1, "positionedElements", false, false, true));
            _Out.Append(RenderHelper.HTMLer.JSONObject(false, 1));
            ToHiddenToolTipsJSONString(RenderHelper);
            _Out.Append(RenderHelper.HTMLer.JSONObject(true, 1));

            return _Out.ToString();
        }
        /// <summary>
        /// Assumes JSON it is wrapped in {}
        /// </summary>
        public String ToHiddenToolTipsJSONString(AthenaWebRenderHelper RenderHelper)
        {
            StringBuilder _Out = new StringBuilder();
            _Out.Append(RenderHelper.HTMLer.JSONObjectKey(1, "tableToolTipIDs", false, false, true));
            _Out.Append(RenderHelper.HTMLer.JSONObject(false, 1));
            // Adds one to each bound to turn the highest index into a count: _MaxRow 3 and _MaxCol
            // 1 write a 4 by 2 grid from the origin, each ID wrapped in double quotes.
            _Out.Append(RenderHelper.Typer.CellValueArrayTOJSON(RenderHelper.HTMLer, _HiddenToolTipIDs, 0, 0, _MaxRow + 1, _MaxCol + 1, "\"", "\"", 2, false));
            _Out.Append(RenderHelper.HTMLer.JSONObject(true, 1));

            return _Out.ToString();
        }
        #endregion
    }
}
