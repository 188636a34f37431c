/*
 * Builds a hidden div (class "hide") holding a JSON object that describes the current sheet for
 * the client. The object carries node identity, calculation mode, header and gridline flags,
 * outline depths, sheet index and ID, view and prompt areas, and paging data. After these come the
 * tooltip, positioned-element and Calculon JSON fragments that the caller has already rendered,
 * then the row and column groupings. The first ToString serves the normal view; the second writes
 * a smaller per-page object into a div whose id carries the page. Neither method touches instance
 * state, so one instance can render any number of sheets or pages.
 */
using System;
using System.Linq;
using System.Text;
using Agora.Athena.Datasources;
using Agora.Athena.Formatting;
using Agora.Gateway;
namespace Agora.Athena.Render.Web
{
    class AthenaWebRenderGroupingJSON
    {
        #region Constructors
        public AthenaWebRenderGroupingJSON(): base()
        {
        }
        public String ToString(AthenaWebRenderHelper RenderHelper, AthenaGroupings SheetGroupings,
                                bool ShowRowHeaders, bool ShowColHeaders, String TableToolTipIDs, String PositionedElementsJSON, String CalculonJSON,
                                int MaxRowLevel, int MaxColLevel)
        {
            StringBuilder _SB = new StringBuilder();

            // The id here is the fixed JSONGroupingStr; the per-page overload adds the page text
            // to its id so several page divs can sit in one document.
            _SB.Append(RenderHelper.HTMLer.DivTag(RenderHelper.HTMLer.newAttributeArray("id=JSONGroupingStr,class=hide")));
            _SB.Append(RenderHelper.HTMLer.JSONObject(false));
            {
                _SB.Append(RenderHelper.HTMLer.JSONObjectKey(1, "nodeID", RenderHelper.CurrentNodeID, true));
            }
            {
                // parentNodeID is written from bool.ToString(), which is the text "False".
                _SB.Append(RenderHelper.HTMLer.JSONObjectKey(1, "parentNodeID", false.ToString(), true));
            }
            {
                _SB.Append(RenderHelper.HTMLer.JSONObjectKey(1, "nodeCategory", "100900", true));
            }
            {
                // Casting the enum to int and calling GetHashCode on that int gives back the same
                // integer, so the mode is written as its numeric value.
                _SB.Append(RenderHelper.HTMLer.JSONObjectKey(1, "calculationMode", ((int)RenderHelper.CurrentWB.AthenaOptions.CalculationMode).GetHashCode().ToString(), true));
            }
            {
                _SB.Append(RenderHelper.HTMLer.JSONObjectKey(1, "publishVersion", "3", true));
            }
            {
                // bool.ToString yields "True" or "False" with a capital first letter; the other
                // flag keys below are written the same way.
                _SB.Append(RenderHelper.HTMLer.JSONObjectKey(1, "tableHasRowHeaderCells", ShowRowHeaders.ToString(), true));
            }
            {
                _SB.Append(RenderHelper.HTMLer.JSONObjectKey(1, "tableHasColHeaderCells", ShowColHeaders.ToString(), true));
            }
            {
                _SB.Append(RenderHelper.HTMLer.JSONObjectKey(1, "tableHasHeadersInLiveMode", RenderHelper.CurrentWS.Options.ShowRowColumnHeadersInLiveMode.ToString(), true));
            }
            {
                _SB.Append(RenderHelper.HTMLer.JSONObjectKey(1, "tableHasGridlines", RenderHelper.CurrentWS.Options.ShowGridlines.ToString(), true));
            }
            {
                _SB.Append(RenderHelper.HTMLer.JSONObjectKey(1, "rowMaxLevel", MaxRowLevel.ToString(), true));
            }
            {
                _SB.Append(RenderHelper.HTMLer.JSONObjectKey(1, "colMaxLevel", MaxColLevel.ToString(), true));
            }
            {
                // SheetIndex comes from the workbook's display order, while SheetID below is read
                // from the sheet itself.
                _SB.Append(RenderHelper.HTMLer.JSONObjectKey(1, "SheetIndex", RenderHelper.CurrentWB.GetSheetDisplayIndex(RenderHelper.CurrentWS).ToString(), true));
            }
            {
                _SB.Append(RenderHelper.HTMLer.JSONObjectKey(1, "SheetID", RenderHelper.CurrentWS.SheetID.ToString(), true));
            }
            {
                _SB.Append(RenderHelper.HTMLer.JSONObjectKey(1, "SheetDetails", RenderHelper.Typer.AthenaSheetDetailsToJSON(RenderHelper.CurrentWB, RenderHelper.HTMLer), true, false, false, true));
            }
            {
                _SB.Append(RenderHelper.HTMLer.JSONObjectKey(1, "ViewAreas", RenderHelper.Typer.AthenaWorksheetViewAreasToJSON(RenderHelper.HTMLer, RenderHelper.CurrentWS.ViewAreas, 2), true, false, false, true));
            }
            {
                // Prompt areas go through the same view-area serializer as ViewAreas, at the same
                // depth of 2.
                _SB.Append(RenderHelper.HTMLer.JSONObjectKey(1, "PromptAreas", RenderHelper.Typer.AthenaWorksheetViewAreasToJSON(RenderHelper.HTMLer, RenderHelper.CurrentWS.PromptAreas, 2), true, false, false, true));
            }
            {
                _SB.Append(RenderHelper.HTMLer.JSONObjectKey(1, "IsSinglePageMode", RenderHelper.CurrentWB.AthenaOptions.IsSinglePageMode.ToString(), true));
            }
            //We have to calculate the PageSummary first so we can page up at the start
            //We need to output PageSummary and CurrentPages as static JSONObjectKeys
            {
                _SB.Append(RenderHelper.HTMLer.JSONObjectKey(1, "PageSummary", RenderHelper.Typer.AthenaPageToHTML(RenderHelper, 2, true, false), true, false, false, true));
            }
            // Only single-page mode gets CurrentPage here; the View All Pages overload writes its
            // own Page key per page.
            if (RenderHelper.CurrentWB.AthenaOptions.IsSinglePageMode)
            {
                _SB.Append(RenderHelper.HTMLer.JSONObjectKey(1, "CurrentPage", RenderHelper.Typer.AthenaPageToHTML(RenderHelper, 2, false, true), true, false, false, true));
            }
            // The three fragments are spliced in raw, with commas between them. No comma is added
            // before TableToolTipIDs or after CalculonJSON, so any separator in those places has
            // to come from the preceding key or from the fragments themselves.
            _SB.Append(TableToolTipIDs);
            _SB.Append(",");
            _SB.Append(PositionedElementsJSON);
            _SB.Append(",");
            _SB.Append(CalculonJSON);
            // Row groupings are written before column groupings, each serialized by the groupings
            // object directly after the Calculon fragment.
            _SB.Append(SheetGroupings.ToString(AthenaGroupingTypes.Row, RenderHelper.HTMLer));
            _SB.Append(SheetGroupings.ToString(AthenaGroupingTypes.Column, RenderHelper.HTMLer));

            _SB.Append(RenderHelper.HTMLer.JSONObject(true));
            _SB.Append(RenderHelper.HTMLer.DivTag(true));

            return _SB.ToString();
        }
        /// <summary>
        /// Used to populate the JSONGroupingStr for the View All Pages mode
        /// </summary>
        public String ToString(AthenaWebRenderHelper RenderHelper, AthenaGroupings SheetGroupings,
                                String TableToolTipIDs, String PositionedElementsJSON, String CalculonJSON)
        {
            StringBuilder _SB = new StringBuilder();

            // Page.ToString() is appended to the id so each page gets its own hidden div; a page
            // that prints as "2" gives JSONGroupingStr_2.
            _SB.Append(RenderHelper.HTMLer.DivTag(RenderHelper.HTMLer.newAttributeArray("id=JSONGroupingStr_" + RenderHelper.Page.ToString() + ",class=hide")));
            _SB.Append(RenderHelper.HTMLer.JSONObject(false));
            // Uses the same AthenaPageToHTML flags as CurrentPage in the first overload, but under
            // the key Page and without any of the sheet metadata.
            _SB.Append(RenderHelper.HTMLer.JSONObjectKey(1, "Page", RenderHelper.Typer.AthenaPageToHTML(RenderHelper, 2, false, true), true, false, false, true));
            _SB.Append(TableToolTipIDs);
            _SB.Append(",");
            _SB.Append(PositionedElementsJSON);
            _SB.Append(",");
            _SB.Append(CalculonJSON);
            _SB.Append(RenderHelper.HTMLer.JSONObject(true));
            _SB.Append(RenderHelper.HTMLer.DivTag(true));

            return _SB.ToString();
        }
        #endregion
    }
}
