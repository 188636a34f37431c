/*
 * Turns spreadsheet model values into text for a web client: enum values become CSS values or
 * short class names, and undo history, named ranges, prompts, sheet lists, cell values, cell
 * references, page layout, context menus and filter lookup results become HTML fragments or JSON
 * text. The class keeps no state. Each method builds its output in a StringBuilder through the
 * HTMLHelper it is given, which supplies tags, JSON punctuation, escaping and debug indentation.
 * Some methods build on others: the six prompt entry points all go through AthenaPromptsToWeb,
 * which calls AthenaPromptToHTML or AthenaPromptToJSON for each prompt. AthenaPageToHTML embeds
 * the output of AthenaPageRowColsToJSON. Localized labels come from
 * AthenaWebRenderHelper.ResourceManager.
 */
using Agora.Athena.Datasources;
using Agora.Athena.Formatting;
using Agora.Athena.Options;
using Agora.Athena.References;
using Agora.Athena.UndoControl;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Text;
using System.Xml;

namespace Agora.Athena.Render.Web
{
    /// <summary>
    /// Holds no fields, so one instance can serve any number of calls; every method depends only on
    /// its arguments.
    /// </summary>
    public class AthenaTypesToHTML
    {
        public AthenaTypesToHTML()
        {
        }
        /// <summary>
        /// Medium gives 2px and Thick gives 4px. Thin and any other value fall to the default of
        /// 1px, so only these three widths ever reach the page.
        /// </summary>
        public string AthenaBorderWidthToHTML(Agora.Athena.Formatting.AthenaBorderWidths width)
        {
            switch (width)
            {
                case Agora.Athena.Formatting.AthenaBorderWidths.Medium:
                    return "2px";
                case Agora.Athena.Formatting.AthenaBorderWidths.Thick:
                    return "4px";
                default:
                    return "1px";
            }
        }
        /// <summary>
        /// Reverse of AthenaBorderWidthToHTML, but it accepts more inputs: 3px also maps to Medium
        /// and 6px to Thick. A round trip is therefore not lossless: "3px" becomes Medium and is
        /// written back as "2px". Any other string, including one with different spacing or units,
        /// maps to Thin, as the explicit "1px" case also does.
        /// </summary>
        public Agora.Athena.Formatting.AthenaBorderWidths BorderWidthHTMLToAthenaBorderWidth(string widthHTML)
        {
            switch (widthHTML)
            {
                case "2px":
                case "3px":
                    return Agora.Athena.Formatting.AthenaBorderWidths.Medium;
                case "4px":
                case "6px":
                    return Agora.Athena.Formatting.AthenaBorderWidths.Thick;
                case "1px":
                    return Agora.Athena.Formatting.AthenaBorderWidths.Thin;
                default:
                    return Agora.Athena.Formatting.AthenaBorderWidths.Thin;
            }
        }
        public string AthenaBorderToHTML(Agora.Athena.Formatting.AthenaBorder border)
        {
            // Builds a CSS border shorthand in the order style, width, color. The style is the
            // enum name lowercased, so an enum value named Solid gives "solid". The color is
            // whatever ColorTranslator.ToHtml produces, which is either a #RRGGBB value or a known
            // color name.
            return string.Concat(new string[]
            {
                border.Style.ToString().ToLower(),
                " ",
                this.AthenaBorderWidthToHTML(border.Width),
                " ",
                ColorTranslator.ToHtml(border.Color)
            });
        }
        /// <summary>
        /// The match is exact and case-sensitive against the enum member names. Any string not
        /// listed, such as "left" in lower case, gives None, the same as the explicit "None" case.
        /// </summary>
        public Agora.Athena.Formatting.SelectBorderTypes BorderTypeStringToSelectBorderType(string borderType)
        {
            switch (borderType)
            {
                case "None":
                    return Agora.Athena.Formatting.SelectBorderTypes.None;
                case "Left":
                    return Agora.Athena.Formatting.SelectBorderTypes.Left;
                case "Bottom":
                    return Agora.Athena.Formatting.SelectBorderTypes.Bottom;
                case "Right":
                    return Agora.Athena.Formatting.SelectBorderTypes.Right;
                case "DoubleBottom":
                    return Agora.Athena.Formatting.SelectBorderTypes.DoubleBottom;
                case "ThickBottom":
                    return Agora.Athena.Formatting.SelectBorderTypes.ThickBottom;
                case "TopBottom":
                    return Agora.Athena.Formatting.SelectBorderTypes.TopBottom;
                case "TopDoubleBottom":
                    return Agora.Athena.Formatting.SelectBorderTypes.TopDoubleBottom;
                case "TopThickBottom":
                    return Agora.Athena.Formatting.SelectBorderTypes.TopThickBottom;
                case "All":
                    return Agora.Athena.Formatting.SelectBorderTypes.All;
                case "Outline":
                    return Agora.Athena.Formatting.SelectBorderTypes.Outline;
                case "ThickBox":
                    return Agora.Athena.Formatting.SelectBorderTypes.ThickBox;
                default:
                    return Agora.Athena.Formatting.SelectBorderTypes.None;
            }
        }
        /// <summary>
        /// Gives short class names: "lt", "ct" or "rt". Only centered text looks at IsWrap: Center
        /// with wrap gives "ctw", while Far gives "rt" whether or not it wraps.
        /// </summary>
        public string AthenaHorizontalAlignmentToClassName(Agora.Athena.Formatting.AthenaAlignments Alignment, bool IsWrap)
        {
            switch (Alignment)
            {
                case Agora.Athena.Formatting.AthenaAlignments.Center:
                    return "ct" + (IsWrap ? "w" : "");
                case Agora.Athena.Formatting.AthenaAlignments.Far:
                    return "rt";
                default:
                    return "lt";
            }
        }
        /// <summary>
        /// Maps to CSS text-align keywords. Near and any other value give "left".
        /// </summary>
        public string AthenaHorizontalAlignmentToHTML(Agora.Athena.Formatting.AthenaAlignments Alignment)
        {
            switch (Alignment)
            {
                case Agora.Athena.Formatting.AthenaAlignments.Center:
                    return "center";
                case Agora.Athena.Formatting.AthenaAlignments.Far:
                    return "right";
                default:
                    return "left";
            }
        }
        /// <summary>
        /// Wrap takes priority over horizontal centering for vertical Center: Center with IsWrap
        /// gives "mdw", Center without wrap but with IsHorizontalCenter gives "mdc", and plain
        /// Center gives "md". Far gives "bt" or "btc". The default "tp" ignores both flags.
        /// </summary>
        public string AthenaVerticalAlignmentToClassName(Agora.Athena.Formatting.AthenaAlignments Alignment, bool IsWrap, bool IsHorizontalCenter)
        {
            switch (Alignment)
            {
                case Agora.Athena.Formatting.AthenaAlignments.Center:
                    return "md" + (IsWrap ? "w" : IsHorizontalCenter ? "c" : "");
                case Agora.Athena.Formatting.AthenaAlignments.Far:
                    return "bt" + (IsHorizontalCenter ? "c" : "");
                default:
                    return "tp";
            }
        }
        /// <summary>
        /// Sends a window of at most 20 history entries around the current undo index instead of
        /// the whole list. Example: Index 25 and Count 30 give shownStart 15 and shownEnd 30, since
        /// 35 is not below 30, and a reported position of 10. Index 3 gives shownStart 0 and
        /// position 3.
        /// </summary>
        public string AthenaUndoManagerToJSON(Agora.Athena.UndoControl.AthenaUndoRedoManager manager, bool showAll, HTMLHelper h)
        {
            int shownStart = (manager.Index - 10 > 0) ? (manager.Index - 10) : 0;
            int shownEnd = (manager.Index + 10 < manager.Count) ? (manager.Index + 10) : manager.Count;
            StringBuilder stringBuilder = new StringBuilder();
            // The position is relative to shownStart, so it indexes into the trimmed array the
            // client receives rather than into the full history.
            stringBuilder.Append(h.JSONObjectKey(1, "UndoRedoPosition", (manager.Index - shownStart).ToString(), true));
            if (showAll)
            {
                stringBuilder.Append(h.JSONObjectKey(1, "UndoRedoArray", false, true, true));
                stringBuilder.Append(h.JSONArray(false, false, 1));
                for (int i = shownStart; i < shownEnd; i++)
                {
                    // Each description is escaped and quoted. A comma follows every entry except
                    // the one at shownEnd - 1, so the array stays valid JSON.
                    stringBuilder.Append(h.debugTab(2) + "\"" + h.escapeJSONValue(manager.GetDescriptionAt(i)) + "\"" + ((i != shownEnd - 1) ? "," : "") + h.debugLine());
                }
                stringBuilder.Append(h.JSONArray(true, false, 1));
            }
            else
            {
                // When showAll is false, only the manager's UndoDescription is written under the
                // same key, as one value instead of an array.
                stringBuilder.Append(h.JSONObjectKey(2, "UndoRedoArray", manager.UndoDescription, false));
            }
            return stringBuilder.ToString();
        }
        /// <summary>
        /// Dictionary enumerators are structs passed by value here, so calling MoveNext advances
        /// this method's copies and leaves the caller's enumerators where they were. Book-level
        /// names are written before sheet-level ones. A single showComma flag spans both loops, so
        /// the comma sequence carries on from the first dictionary into the second.
        /// </summary>
        public string AthenaNamedRangesToJSON(Dictionary<string, AthenaNamedRange[]>.Enumerator BookNamedRanges, Dictionary<string, AthenaNamedRange[]>.Enumerator SheetNamedRanges, HTMLHelper h)
        {
            StringBuilder stringBuilder = new StringBuilder();
            StringBuilder sheetIndexes = new StringBuilder();
            bool showComma = false;
            while (BookNamedRanges.MoveNext())
            {
                stringBuilder.Append(this.AthenaNamedRangeToJSON(BookNamedRanges.Current, h, showComma));
                // The sheet ID for each name is read from the StartCell of the first area only, so
                // every array in both dictionaries must contain at least one element.
                sheetIndexes.Append(h.JSONObjectKey(3, BookNamedRanges.Current.Key, BookNamedRanges.Current.Value[0].StartCell.Sheet.SheetID.ToString(), showComma, true));
                showComma = true;
            }
            while (SheetNamedRanges.MoveNext())
            {
                stringBuilder.Append(this.AthenaNamedRangeToJSON(SheetNamedRanges.Current, h, showComma));
                sheetIndexes.Append(h.JSONObjectKey(3, SheetNamedRanges.Current.Key, SheetNamedRanges.Current.Value[0].StartCell.Sheet.SheetID.ToString(), showComma, true));
                showComma = true;
            }
            // The SheetIndexes key and its opening brace are inserted at the front only after both
            // loops finish, because its comma flag must reflect whether any named range was
            // written. When both dictionaries are empty, showComma is false and the object is
            // written empty.
            sheetIndexes.Insert(0, h.JSONObjectKey(2, "SheetIndexes", showComma, true, true, true) + h.JSONObject(false));
            sheetIndexes.Append(h.JSONObject(true));
            // The name-to-sheet map always follows all the named range keys in the output.
            stringBuilder.Append(sheetIndexes.ToString());
            return stringBuilder.ToString();
        }
        /// <summary>
        /// Writes one key per name holding an array of areas. Each area is an inner array of start
        /// column, start row, end column and end row. For example, an area from column 2 row 3 to
        /// column 5 row 7 becomes 2,3,5,7.
        /// </summary>
        private string AthenaNamedRangeToJSON(KeyValuePair<string, AthenaNamedRange[]> NamedRange, HTMLHelper h, bool showComma)
        {
            StringBuilder stringBuilder = new StringBuilder();
            stringBuilder.Append(h.JSONObjectKey(2, NamedRange.Key, showComma, true, true));
            stringBuilder.Append(h.JSONArray(false, false, 2));
            for (int i = 0; i < NamedRange.Value.Length; i++)
            {
                stringBuilder.Append(h.JSONArray(false, false, 3));
                stringBuilder.Append(string.Concat(new object[]
                {
                    NamedRange.Value[i].StartCell.Column,
                    ",",
                    NamedRange.Value[i].StartCell.Row,
                    ",",
                    NamedRange.Value[i].EndCell.Column,
                    ",",
                    NamedRange.Value[i].EndCell.Row
                }));
                // The second argument is true for every area except the last, which matches how
                // the other arrays here add separators between elements.
                stringBuilder.Append(h.JSONArray(true, i != NamedRange.Value.Length - 1, 3));
            }
            stringBuilder.Append(h.JSONArray(true, false, 2));
            return stringBuilder.ToString();
        }
        /// <summary>
        /// The HTML overloads pass returnOnlyJSON false. The one-source overloads pass
        /// returnBothBookAndSheet false, and the two-source overloads pass true.
        /// </summary>
        public string AthenaPromptsToHTML(Agora.Athena.Datasources.AthenaWorkbook workbook, HTMLHelper h)
        {
            return this.AthenaPromptsToWeb(workbook, null, h, false, false);
        }
        public string AthenaPromptsToHTML(Agora.Athena.Datasources.AthenaWorksheet worksheet, HTMLHelper h)
        {
            return this.AthenaPromptsToWeb(null, worksheet, h, false, false);
        }
        public string AthenaPromptsToHTML(Agora.Athena.Datasources.AthenaWorkbook workbook, Agora.Athena.Datasources.AthenaWorksheet worksheet, HTMLHelper h)
        {
            return this.AthenaPromptsToWeb(workbook, worksheet, h, false, true);
        }
        /// <summary>
        /// The JSON overloads mirror the HTML ones with returnOnlyJSON true. The result is a JSON
        /// array of prompt objects without embedded HTML.
        /// </summary>
        public string AthenaPromptsToJSON(Agora.Athena.Datasources.AthenaWorkbook workbook, HTMLHelper h)
        {
            return this.AthenaPromptsToWeb(workbook, null, h, true, false);
        }
        public string AthenaPromptsToJSON(Agora.Athena.Datasources.AthenaWorksheet worksheet, HTMLHelper h)
        {
            return this.AthenaPromptsToWeb(null, worksheet, h, true, false);
        }
        public string AthenaPromptsToJSON(Agora.Athena.Datasources.AthenaWorkbook workbook, Agora.Athena.Datasources.AthenaWorksheet worksheet, HTMLHelper h)
        {
            return this.AthenaPromptsToWeb(workbook, worksheet, h, true, true);
        }
        /// <summary>
        /// Shared worker for the six prompt overloads. The source is the workbook when it is
        /// non-null, otherwise the worksheet, so at least one must be given. In combined mode with
        /// both sources present, the book's prompts are written first. The method then calls itself
        /// with workbook null to add the sheet's prompts inside the same list or array, and that
        /// nested call writes the closing tags.
        /// </summary>
        private string AthenaPromptsToWeb(Agora.Athena.Datasources.AthenaWorkbook workbook, Agora.Athena.Datasources.AthenaWorksheet worksheet, HTMLHelper h, bool returnOnlyJSON, bool returnBothBookAndSheet)
        {
            StringBuilder stringBuilder = new StringBuilder();
            StringBuilder jsonBuilder = new StringBuilder();
            // The opening div and ul, or the opening bracket, are skipped only in the nested sheet
            // pass of combined mode, where workbook is null. That lets the sheet's prompts join
            // the list already opened by the book pass.
            if (!returnBothBookAndSheet || (returnBothBookAndSheet && workbook != null))
            {
                if (!returnOnlyJSON)
                {
                    stringBuilder.Append(h.DivTag(1, h.newAttributeArray("id=promptsPre")));
                    stringBuilder.Append(h.ListTag(false, 2, ListTypes.Unordered, h.newAttributeArray("id=prompts,class=prompts")) + h.debugLine());
                }
                else
                {
                    jsonBuilder.Append(h.JSONArray(false));
                }
            }
            // The "no prompts" message appears only in single-source HTML mode. Its %%1
            // placeholder becomes the localized word for workbook or worksheet. In combined mode
            // an empty source simply adds no items, and in JSON mode an empty source yields an
            // empty array.
            if (((workbook != null) ? workbook.PromptCount : worksheet.PromptCount) == 0 && !returnBothBookAndSheet)
            {
                if (!returnOnlyJSON)
                {
                    stringBuilder.Append(h.ListItemTag(false, 3, false) + AthenaWebRenderHelper.ResourceManager.GetString("PromptsNoPrompts").Replace("%%1", (workbook != null) ? AthenaWebRenderHelper.ResourceManager.GetString("Workbook") : AthenaWebRenderHelper.ResourceManager.GetString("Worksheet")) + h.ListItemTag(true, 0, true));
                }
            }
            else
            {
                // The prompt count is read again on each iteration from whichever source is
                // active, the workbook taking precedence when both are set.
                for (int i = 0; i < ((workbook != null) ? workbook.PromptCount : worksheet.PromptCount); i++)
                {
                    if (!returnOnlyJSON)
                    {
                        stringBuilder.Append(this.AthenaPromptToHTML(((workbook != null) ? workbook.GetPromptAt(i) : worksheet.GetPromptAt(i)), h, false));
                    }
                    else
                    {
                        // Commas separate the prompts within one source only. The comma between
                        // the book part and the sheet part is added further down.
                        jsonBuilder.Append(this.AthenaPromptToJSON(((workbook != null) ? workbook.GetPromptAt(i) : worksheet.GetPromptAt(i)), h, false) + ((i != ((workbook != null) ? workbook.PromptCount : worksheet.PromptCount) - 1) ? "," : ""));
                    }
                }
                // The Execute and Reset row is written exactly once per HTML list. It appears in
                // single-source mode and in the nested sheet pass. It also appears in the book
                // pass when the sheet has no prompts, because no nested pass follows in that case.
                if (!returnOnlyJSON && (!returnBothBookAndSheet || (returnBothBookAndSheet && (workbook == null || (workbook != null && worksheet != null && worksheet.PromptCount == 0)))))
                {
                    stringBuilder.Append(h.ListItemTag(false, 3, true));
                    stringBuilder.Append(h.DivTag(4, h.newAttributeArray("class=r"), false) + h.DivTag(true));
                    stringBuilder.Append(h.DivTag(4, h.newAttributeArray("class=c i"), false) + h.DivTag(true));
                    stringBuilder.Append(h.InputTag(4, "button", "submit", AthenaWebRenderHelper.ResourceManager.GetString("Execute")));
                    stringBuilder.Append(h.InputTag(4, "reset", "reset", AthenaWebRenderHelper.ResourceManager.GetString("Reset")));
                    stringBuilder.Append(h.ListItemTag(true, 3, true));
                }
            }
            if (!returnOnlyJSON)
            {
                // A worksheet with prompts triggers the nested pass, and that pass closes the ul
                // and div itself, since its own workbook is null. Otherwise this call closes them
                // here.
                if (returnBothBookAndSheet && workbook != null && worksheet != null && worksheet.PromptCount > 0)
                {
                    stringBuilder.Append(this.AthenaPromptsToWeb(null, worksheet, h, returnOnlyJSON, returnBothBookAndSheet));
                }
                else
                {
                    stringBuilder.Append(h.ListTag(true, 2));
                    stringBuilder.Append(h.DivTag(true, 1));
                }
                return stringBuilder.ToString();
            }
            // JSON follows the same split as HTML. The comma between the two parts is written only
            // when both the book and the sheet have prompts, and the nested call appends the
            // closing bracket.
            if (returnBothBookAndSheet && workbook != null && worksheet != null && worksheet.PromptCount > 0)
            {
                if (workbook.PromptCount > 0 && worksheet.PromptCount > 0)
                {
                    jsonBuilder.Append(",");
                }
                jsonBuilder.Append(this.AthenaPromptsToWeb(null, worksheet, h, returnOnlyJSON, returnBothBookAndSheet));
            }
            else
            {
                jsonBuilder.Append(h.JSONArray(true));
            }
            return jsonBuilder.ToString();
        }
        /// <summary>
        /// Lays out one prompt as floated divs. A hidden remove icon comes first, then an asterisk
        /// when the prompt is mandatory, then the label (the description, or the code when the
        /// description is empty), then "=" or the localized "from", then the input. Range prompts
        /// add "to" and a second input. Inputs are named Code_From and Code_To. A non-empty current
        /// value is shown in preference to the default. InnerHTMLOnly drops the surrounding li, as
        /// AthenaPromptToJSON uses it.
        /// </summary>
        public string AthenaPromptToHTML(Agora.Athena.Datasources.AthenaPrompt prompt, HTMLHelper h, bool InnerHTMLOnly)
        {
            StringBuilder stringBuilder = new StringBuilder();
            if (!InnerHTMLOnly)
            {
                stringBuilder.Append(h.ListItemTag(false, 2, true));
            }
            stringBuilder.Append(h.DivTag(h.newAttributeArray("class=r,style=float:right;display:none;margin-right:20px;")) + h.ImgTag(prompt.Code + "Remove", "Images/DocumentBased/Athena/Clear.gif", AthenaWebRenderHelper.ResourceManager.GetString("PromptRemove") + " " + prompt.Code, null) + h.DivTag(true));
            stringBuilder.Append(h.DivTag(h.newAttributeArray("class=c,style=float:right;")) + (prompt.IsMandatory ? "*" : "") + h.DivTag(true));
            stringBuilder.Append(h.DivTag(h.newAttributeArray("class=r")) + ((prompt.Description.Length > 0) ? prompt.Description : prompt.Code) + h.DivTag(true));
            stringBuilder.Append(h.DivTag(h.newAttributeArray("class=c i")) + (prompt.IsRange ? AthenaWebRenderHelper.ResourceManager.GetString("From").ToLower() : "=") + h.DivTag(true));
            stringBuilder.Append(this.AthenaPromptInputByTypeToHTML(prompt.Type, prompt.Code + "_From", (prompt.CurrentValueFrom.Length > 0) ? prompt.CurrentValueFrom : prompt.DefaultValueFrom, h, prompt.GetCanUseAFL()));
            if (prompt.IsRange)
            {
                stringBuilder.Append(h.DivTag(h.newAttributeArray("class=c i")) + AthenaWebRenderHelper.ResourceManager.GetString("To").ToLower() + h.DivTag(true));
                stringBuilder.Append(this.AthenaPromptInputByTypeToHTML(prompt.Type, prompt.Code + "_To", (prompt.CurrentValueTo.Length > 0) ? prompt.CurrentValueTo : prompt.DefaultValueTo, h, prompt.GetCanUseAFL()));
            }
            if (!InnerHTMLOnly)
            {
                stringBuilder.Append(h.ListItemTag(true, 2, true));
            }
            return stringBuilder.ToString();
        }
        /// <summary>
        /// Every prompt gets a text input followed by icon divs. Image ids are built from inputName
        /// with the suffixes Down, Down2 and AFL.
        /// </summary>
        public string AthenaPromptInputByTypeToHTML(Agora.Athena.Datasources.AthenaPromptTypes type, string inputName, string value, HTMLHelper h, bool hasAFL)
        {
            StringBuilder stringBuilder = new StringBuilder();
            stringBuilder.Append(h.InputTag(0, "text", inputName, value));
            // DateTime prompts get two icons, one for the date and one for the time. Every other
            // type gets a single icon whose file name is the type name, except Period, which
            // reuses the Text image.
            if (type == Agora.Athena.Datasources.AthenaPromptTypes.DateTime)
            {
                stringBuilder.Append(h.DivTag(h.newAttributeArray("class=imgDiv")));
                stringBuilder.Append(h.ImgTag(inputName + "Down", "Images/Prompt/Date.gif", AthenaWebRenderHelper.ResourceManager.GetString("Date"), null));
                stringBuilder.Append(h.ImgTag(inputName + "Down2", "Images/Prompt/Time.gif", AthenaWebRenderHelper.ResourceManager.GetString("Time"), null));
                stringBuilder.Append(h.DivTag(true));
            }
            else
            {
                stringBuilder.Append(h.DivTag(h.newAttributeArray("class=imgDiv")));
                stringBuilder.Append(h.ImgTag(inputName + "Down", "Images/Prompt/" + ((type == Agora.Athena.Datasources.AthenaPromptTypes.Period) ? Agora.Athena.Datasources.AthenaPromptTypes.Text.ToString() : type.ToString()) + ".gif", type.ToString(), null));
                stringBuilder.Append(h.DivTag(true));
            }
            // The filter lookup icon is always written. When hasAFL is false it is only hidden
            // with display:none, so the markup is the same for every prompt.
            stringBuilder.Append(h.DivTag(h.newAttributeArray("class=imgDiv" + ((!hasAFL) ? ",style=display:none;" : ""))));
            stringBuilder.Append(h.ImgTag(inputName + "AFL", "Images/DocumentBased/Athena/FilterLookup.gif", AthenaWebRenderHelper.ResourceManager.GetString("FilterLookup"), null));
            stringBuilder.Append(h.DivTag(true));
            return stringBuilder.ToString();
        }
        /// <summary>
        /// Serializes one prompt as a flat object. Boolean values go through ToString, so they
        /// appear as the strings "True" and "False". The To keys are present only for range
        /// prompts.
        /// </summary>
        public string AthenaPromptToJSON(Agora.Athena.Datasources.AthenaPrompt prompt, HTMLHelper h, bool outHTML)
        {
            StringBuilder stringBuilder = new StringBuilder();
            stringBuilder.Append(h.JSONObject(false));
            stringBuilder.Append(h.JSONObjectKey(1, "Code", prompt.Code, true));
            stringBuilder.Append(h.JSONObjectKey(1, "Description", prompt.Description, true));
            stringBuilder.Append(h.JSONObjectKey(1, "Type", prompt.Type.ToString(), true));
            stringBuilder.Append(h.JSONObjectKey(1, "CurrentValueFrom", prompt.CurrentValueFrom, true));
            stringBuilder.Append(h.JSONObjectKey(1, "DefaultValueFrom", prompt.DefaultValueFrom, true));
            stringBuilder.Append(h.JSONObjectKey(1, "IsRange", prompt.IsRange.ToString(), true));
            if (prompt.IsRange)
            {
                stringBuilder.Append(h.JSONObjectKey(1, "CurrentValueTo", prompt.CurrentValueTo, true));
                stringBuilder.Append(h.JSONObjectKey(1, "DefaultValueTo", prompt.DefaultValueTo, true));
            }
            stringBuilder.Append(h.JSONObjectKey(1, "IsMandatory", prompt.IsMandatory.ToString(), true));
            // HasAFL receives outHTML in the position where the earlier keys receive true, because
            // the HTML key follows only when outHTML is set.
            stringBuilder.Append(h.JSONObjectKey(1, "HasAFL", prompt.GetCanUseAFL().ToString(), outHTML));
            if (outHTML)
            {
                // Embeds the prompt's inner markup without its li, with newlines removed so the
                // value stays on one line.
                stringBuilder.Append(h.JSONObjectKey(1, "HTML", this.AthenaPromptToHTML(prompt, h, true).Replace("\n", ""), false));
            }
            stringBuilder.Append(h.JSONObject(true));
            return stringBuilder.ToString();
        }
        /// <summary>
        /// Lists only sheets whose VisiblityMode is Visible. Index counts visible sheets only,
        /// while ID is the sheet's own SheetID. For example, with sheets visible, hidden, visible,
        /// the output has Index 0 and Index 1 carrying the IDs of the first and third sheets.
        /// </summary>
        public string AthenaSheetDetailsToJSON(Agora.Athena.Datasources.AthenaWorkbook workbook, HTMLHelper h)
        {
            StringBuilder stringBuilder = new StringBuilder();
            int visibleIndex = 0;
            stringBuilder.Append(h.JSONArray(false, false, false));
            for (int i = 0; i < workbook.SheetsCount; i++)
            {
                if (workbook.GetSheetAt(i).Options.VisiblityMode == AthenaVisibiltyModes.Visible)
                {
                    // The JSON object is written by hand. Only the name goes through
                    // escapeJSONValue, and the index and ID are written as bare numbers.
                    stringBuilder.Append(((visibleIndex > 0) ? "," : "") + "{\"Index\":" + visibleIndex + ", \"ID\": " + workbook.GetSheetAt(i).SheetID + ", \"Name\": \"" + h.escapeJSONValue(workbook.GetSheetAt(i).Name) + "\"}");
                    visibleIndex++;
                }
            }
            stringBuilder.Append(h.JSONArray(true, false, false));
            return stringBuilder.ToString();
        }
        /// <summary>
        /// Turns a sparse 2D array into nested objects keyed by absolute row and then absolute
        /// column. Null cells are skipped, and rows with no non-null cell produce no key. MaxRow
        /// and MaxCol are the number of rows and columns read from index 0. For example, with
        /// RowStart 10 and ColStart 2, cells [0,1] and [2,0] become row "10" holding column "3",
        /// and row "12" holding column "2".
        /// </summary>
        public string CellValueArrayTOJSON(HTMLHelper HTMLer, string[,] ValueArray, int RowStart, int ColStart, int MaxRow, int MaxCol, string PrePendStr, string PostPendStr, int Tabs, bool ShowPreComma)
        {
            StringBuilder stringBuilder = new StringBuilder();
            bool noRowWritten = true;
            int openRow = -1;
            int cellsInRow = 0;
            // The loop runs to MaxRow inclusive. The extra final pass reads no cells and only
            // closes the last open row object, and only when some row was written.
            for (int i = 0; i <= MaxRow; i++)
            {
                if (i != MaxRow)
                {
                    for (int j = 0; j < MaxCol; j++)
                    {
                        if (ValueArray[i, j] != null)
                        {
                            // A row object is opened lazily on its first non-null cell. Before
                            // that, the previous row's object is closed if one is open, which is
                            // why openRow starts at -1.
                            if (i != openRow)
                            {
                                if (openRow >= 0)
                                {
                                    stringBuilder.Append(HTMLer.JSONObject(true, Tabs));
                                }
                                // noRowWritten is passed negated, so the first row key gets no
                                // leading comma and each later one does.
                                stringBuilder.Append(HTMLer.JSONObjectKey(Tabs, (i + RowStart).ToString(), !noRowWritten, true, true) + HTMLer.JSONObject(false, Tabs));
                                cellsInRow = 0;
                                openRow = i;
                            }
                            // Each value is wrapped in PrePendStr and PostPendStr. cellsInRow != 0
                            // marks every cell after the first in its row, and the counter is
                            // reset whenever a new row opens.
                            stringBuilder.Append(HTMLer.JSONObjectKey(Tabs + 1, (j + ColStart).ToString(), PrePendStr + ValueArray[i, j] + PostPendStr, cellsInRow != 0, true, false, true));
                            cellsInRow++;
                            noRowWritten = false;
                        }
                    }
                }
                else if (!noRowWritten)
                {
                    stringBuilder.Append(HTMLer.JSONObject(true, Tabs));
                }
            }
            // When nothing was written, the result is the empty string, and no leading comma is
            // added even if ShowPreComma is set.
            return ((ShowPreComma && stringBuilder.Length > 0) ? "," : "") + stringBuilder.ToString();
        }
        /// <summary>
        /// Writes a dependants array in which every entry has the same four-number shape: start
        /// column, start row, end column, end row. A single cell repeats its own column and row, so
        /// cell 4,9 becomes 4,9,4,9. Reference types other than Cell, Range and NamedRange write
        /// nothing.
        /// </summary>
        public string AthenaCellDependantsTOJSON(HTMLHelper HTMLer, Agora.Athena.Datasources.AthenaWorkbook Book, List<AthenaReferenceHolder> Dependants)
        {
            StringBuilder stringBuilder = new StringBuilder();
            bool showComma = false;
            stringBuilder.Append(HTMLer.JSONObjectKey(1, "dependants", false, false, true));
            stringBuilder.Append(HTMLer.JSONArray(false, false, 1, false));
            AthenaNamedRange[] namedRange;
            foreach (AthenaReferenceHolder current in Dependants)
            {
                switch (current.ReferenceType)
                {
                    case AthenaReferenceTypes.Cell:
                        stringBuilder.Append(HTMLer.JSONArray(false, showComma, 2));
                        stringBuilder.Append(HTMLer.debugTab(3) + (current as AthenaReferenceCell).Cell.Column + "," + (current as AthenaReferenceCell).Cell.Row + "," + (current as AthenaReferenceCell).Cell.Column + "," + (current as AthenaReferenceCell).Cell.Row + HTMLer.debugLine());
                        stringBuilder.Append(HTMLer.JSONArray(true, false, 2));
                        showComma = true;
                        break;
                    case AthenaReferenceTypes.Range:
                        stringBuilder.Append(HTMLer.JSONArray(false, showComma, 2));
                        stringBuilder.Append(HTMLer.debugTab(3) + (current as AthenaReferenceRange).StartCell.Column + "," + (current as AthenaReferenceRange).StartCell.Row + "," + (current as AthenaReferenceRange).EndCell.Column + "," + (current as AthenaReferenceRange).EndCell.Row + HTMLer.debugLine());
                        stringBuilder.Append(HTMLer.JSONArray(true, false, 2));
                        showComma = true;
                        break;
                    // A named reference is looked up in Book by name and expands into one entry
                    // per area. Each entry shares the showComma flag, so separators stay correct
                    // across mixed reference types.
                    case AthenaReferenceTypes.NamedRange:
                        namedRange = Book.GetNamedRange((current as AthenaReferenceNamedRange).Name);
                        for (int i = 0; i < namedRange.Length; i++)
                        {
                            AthenaNamedRange athenaNamedRange = namedRange[i];
                            stringBuilder.Append(HTMLer.JSONArray(false, showComma, 2));
                            stringBuilder.Append(HTMLer.debugTab(3) + athenaNamedRange.StartCell.Column + "," + athenaNamedRange.StartCell.Row + "," + athenaNamedRange.EndCell.Column + "," + athenaNamedRange.EndCell.Row + HTMLer.debugLine());
                            stringBuilder.Append(HTMLer.JSONArray(true, false, 2));
                            showComma = true;
                        }
                        namedRange = null;
                        break;
                }
            }
            stringBuilder.Append(HTMLer.JSONArray(true, false, true));
            return stringBuilder.ToString();
        }
        /// <summary>
        /// Writes only the number of precedent cells, not their positions.
        /// </summary>
        public string AthenaCellPresedentsCountTOJSON(HTMLHelper HTMLer, List<AthenaCell> Presedents)
        {
            return HTMLer.JSONObjectKey(1, "presedentsCount", Presedents.Count.ToString(), false);
        }
        /// <summary>
        /// Adds every precedent cell to a RangeFinder and writes the ranges it reports instead of
        /// single cells. Width and Height are turned into inclusive end coordinates: X 2, Y 3,
        /// Width 3, Height 1 gives 2,3,4,3.
        /// </summary>
        public string AthenaCellPresedentsTOJSON(HTMLHelper HTMLer, List<AthenaCell> Presedents)
        {
            StringBuilder stringBuilder = new StringBuilder();
            Agora.Common.ExcelNumberFormat.RangeFinder rangeFinder = new Agora.Common.ExcelNumberFormat.RangeFinder();
            bool showComma = false;
            stringBuilder.Append(HTMLer.JSONObjectKey(1, "presedents", false, false, true));
            stringBuilder.Append(HTMLer.JSONArray(false, false, 1, false));
            foreach (AthenaCell current in Presedents)
            {
                rangeFinder.Add(current.Column, current.Row);
            }
            List<Agora.Common.ExcelNumberFormat.RangeFinderRange> ranges = rangeFinder.Ranges;
            foreach (Agora.Common.ExcelNumberFormat.RangeFinderRange range in ranges)
            {
                stringBuilder.Append(HTMLer.JSONArray(false, showComma, 2, false));
                stringBuilder.Append(string.Concat(new object[]
                {
                    range.X,
                    ",",
                    range.Y,
                    ",",
                    range.X + range.Width - 1,
                    ",",
                    range.Y + range.Height - 1,
                    HTMLer.debugLine()
                }));
                stringBuilder.Append(HTMLer.JSONArray(true, false, false));
                showComma = true;
            }
            stringBuilder.Append(HTMLer.JSONArray(true, false, 1, true));
            return stringBuilder.ToString();
        }
        /// <summary>
        /// Writes a flat array of escaped view area names, with commas before every name except the
        /// first.
        /// </summary>
        public string AthenaWorksheetViewAreasToJSON(HTMLHelper HTMLer, List<AthenaWorksheetViewArea> Areas, int Tabs)
        {
            StringBuilder stringBuilder = new StringBuilder();
            stringBuilder.Append(HTMLer.JSONArray(false));
            for (int i = 0; i < Areas.Count; i++)
            {
                if (i != 0)
                {
                    stringBuilder.Append(",");
                }
                stringBuilder.Append("\"" + HTMLer.escapeJSONValue(Areas[i].Name) + "\"");
            }
            stringBuilder.Append(HTMLer.JSONArray(true));
            return stringBuilder.ToString();
        }
        /// <summary>
        /// Convenience overload that takes the helper, page, workbook and worksheet from
        /// RenderHelper.
        /// </summary>
        public string AthenaPageToHTML(AthenaWebRenderHelper RenderHelper, int Tabs, bool ReturnSummary, bool ReturnSpecific)
        {
            return this.AthenaPageToHTML(RenderHelper.HTMLer, RenderHelper.Page, Tabs, ReturnSummary, ReturnSpecific, RenderHelper.CurrentWB, RenderHelper.CurrentWS);
        }
        /// <summary>
        /// ReturnSpecific adds the current page position and highlight. ReturnSummary adds the page
        /// extents, sheet size, per-row and per-column sizes, and the page break lists. Either
        /// section can be sent alone inside the same object.
        /// </summary>
        public string AthenaPageToHTML(HTMLHelper HTMLer, AthenaPage Page, int Tabs, bool ReturnSummary, bool ReturnSpecific, Agora.Athena.Datasources.AthenaWorkbook CurrentWB, Agora.Athena.Datasources.AthenaWorksheet CurrentWS)
        {
            StringBuilder stringBuilder = new StringBuilder();
            stringBuilder.Append(HTMLer.JSONObject(false, Tabs));
            if (ReturnSpecific)
            {
                stringBuilder.Append(HTMLer.JSONObjectKey(Tabs + 1, "PageRow", Page.CurrentPageRow.ToString(), true));
                stringBuilder.Append(HTMLer.JSONObjectKey(Tabs + 1, "PageCol", Page.CurrentPageCol.ToString(), true));
                stringBuilder.Append(HTMLer.JSONObjectKey(Tabs + 1, "PageNumber", Page.CurrentPageNumber.ToString(), true));
                // PreHighlight gets ReturnSummary as its flag, because more keys follow it only
                // when the summary section is also written.
                stringBuilder.Append(HTMLer.JSONObjectKey(Tabs + 1, "PreHighlight", Page.PreHighlight.ToString(), ReturnSummary));
            }
            if (ReturnSummary)
            {
                stringBuilder.Append(HTMLer.JSONObjectKey(Tabs + 1, "MaxPageRow", Page.MaxPageRow.ToString(), true));
                stringBuilder.Append(HTMLer.JSONObjectKey(Tabs + 1, "MaxPageCol", Page.MaxPageCol.ToString(), true));
                stringBuilder.Append(HTMLer.JSONObjectKey(Tabs + 1, "PageType", Page.PageType.ToString(), true));
                stringBuilder.Append(HTMLer.JSONObjectKey(Tabs + 1, "PageOrient", Page.PageOrientation.ToString(), true));
                stringBuilder.Append(HTMLer.JSONObjectKey(Tabs + 1, "SheetWidth", Page.SheetWidth.ToString(), true));
                stringBuilder.Append(HTMLer.JSONObjectKey(Tabs + 1, "SheetHeight", Page.SheetHeight.ToString(), true));
                // In multi-page mode, outside a view area, the last row is taken from
                // CalcLastPageRowReach. In single-page mode or in a view area, it is taken from
                // PageRangeRow2. Columns follow the same rule on the next line.
                stringBuilder.Append(HTMLer.JSONObjectKey(1, "PageSheetRows", this.AthenaPageRowColsToJSON(true, HTMLer, CurrentWS, Page.PageRangeRow1, (!CurrentWB.AthenaOptions.IsSinglePageMode && !Page.IsViewArea) ? Page.CalcLastPageRowReach(false) : Page.PageRangeRow2), true, false, false, true));
                stringBuilder.Append(HTMLer.JSONObjectKey(1, "PageSheetCols", this.AthenaPageRowColsToJSON(false, HTMLer, CurrentWS, Page.PageRangeCol1, (!CurrentWB.AthenaOptions.IsSinglePageMode && !Page.IsViewArea) ? Page.CalcLastPageColumnReach(false) : Page.PageRangeCol2), true, false, false, true));
                stringBuilder.Append(HTMLer.JSONObjectKey(Tabs + 1, "PageSheetRowsCount", Page.SheetRows.ToString(), true));
                stringBuilder.Append(HTMLer.JSONObjectKey(Tabs + 1, "PageSheetColsCount", Page.SheetColumns.ToString(), true));
                stringBuilder.Append(HTMLer.JSONObjectKey(Tabs + 1, "ViewArea", Page.ViewAreaName, true));
                stringBuilder.Append(HTMLer.JSONObjectKey(Tabs + 1, "PageRowBreaks", false, false, true, false));
                stringBuilder.Append(HTMLer.JSONArray(false));
                // Each row break becomes an object holding the row under "r" and its pixel
                // position under "px". Every object except the last is followed by a separator.
                for (int i = 0; i < Page.PageRowBreakCount; i++)
                {
                    stringBuilder.Append(HTMLer.JSONObject(false));
                    stringBuilder.Append(HTMLer.JSONObjectKey(Tabs + 2, "r", Page.PageRowBreak(i).ToString(), true));
                    stringBuilder.Append(HTMLer.JSONObjectKey(Tabs + 2, "px", Page.PageRowBreakPixel(i).ToString(), false));
                    stringBuilder.Append(HTMLer.JSONObject(true, i != Page.PageRowBreakCount - 1));
                }
                // The row-break array is closed with true and the column-break array with false,
                // because PageColBreaks always follows the row breaks and ends the summary.
                stringBuilder.Append(HTMLer.JSONArray(true, true));
                stringBuilder.Append(HTMLer.JSONObjectKey(Tabs + 1, "PageColBreaks", false, false, true, false));
                stringBuilder.Append(HTMLer.JSONArray(false));
                for (int i = 0; i < Page.PageColumnBreakCount; i++)
                {
                    stringBuilder.Append(HTMLer.JSONObject(false));
                    stringBuilder.Append(HTMLer.JSONObjectKey(Tabs + 2, "c", Page.PageColumnBreak(i).ToString(), true));
                    stringBuilder.Append(HTMLer.JSONObjectKey(Tabs + 2, "px", Page.PageColumnBreakPixel(i).ToString(), false));
                    stringBuilder.Append(HTMLer.JSONObject(true, i != Page.PageColumnBreakCount - 1));
                }
                stringBuilder.Append(HTMLer.JSONArray(true, false));
            }
            stringBuilder.Append(HTMLer.JSONObject(true, Tabs));
            return stringBuilder.ToString();
        }
        /// <summary>
        /// Keys each row or column by its offset from RowCol1, with the range inclusive: RowCol1 5
        /// and RowCol2 7 give keys 0, 1 and 2. When RowCol2 is less than RowCol1, an empty object
        /// is returned.
        /// </summary>
        public string AthenaPageRowColsToJSON(bool IsRows, HTMLHelper HTMLer, Agora.Athena.Datasources.AthenaWorksheet Sheet, int RowCol1, int RowCol2)
        {
            StringBuilder stringBuilder = new StringBuilder();
            stringBuilder.Append(HTMLer.JSONObject(false));
            for (int i = RowCol1; i <= RowCol2; i++)
            {
                stringBuilder.Append(HTMLer.JSONObjectKey(1, (i - RowCol1).ToString(), false, false, true));
                stringBuilder.Append(HTMLer.JSONObject(false));
                stringBuilder.Append(HTMLer.JSONObjectKey(2, "px", (IsRows ? Sheet.GetRowHeightAt(i) : Sheet.GetColumnWidthAt(i)).ToString(), false));
                // The hidden flag is written only for a row or column that is defined and not
                // visible. Undefined ones are never marked hidden, and their px still comes from
                // the sheet's size lookup.
                if ((IsRows && Sheet.IsRowDefined(i) && !Sheet.GetRowAt(i).IsVisible) || (!IsRows && Sheet.IsColumnDefined(i) && !Sheet.GetColumnAt(i).IsVisible))
                {
                    stringBuilder.Append(HTMLer.JSONObjectKey(2, "hidden", true.ToString(), true, true));
                }
                stringBuilder.Append(HTMLer.JSONObject(true, i != RowCol2));
            }
            stringBuilder.Append(HTMLer.JSONObject(true));
            return stringBuilder.ToString();
        }
        /// <summary>
        /// Builds a template menu with a null ID and a single default item. A null ID also adds the
        /// extra closing item and leaves out the JSON definitions block.
        /// </summary>
        public string ContextMenuTemplateToHTML(HTMLHelper HTMLer)
        {
            return this.ContextMenuTemplateToHTML(HTMLer, null, new List<ContextMenuItem>
            {
                new ContextMenuItem()
            });
        }
        public string ContextMenuTemplateToHTML(HTMLHelper HTMLer, string MenuID, List<ContextMenuItem> MenuItems)
        {
            StringBuilder stringBuilder = new StringBuilder();
            // Only the outer div falls back to the id "contextMenu" when MenuID is null. The other
            // ids concatenate MenuID directly, so a null ID gives plain ids such as "prev",
            // "title", "UL" and "next".
            stringBuilder.Append(HTMLer.DivTag(0, HTMLer.newAttributeArray("id=" + ((MenuID == null) ? "contextMenu" : MenuID) + ",class=contextMenu,style=display:none")));
            stringBuilder.Append(HTMLer.SpanTag(false, HTMLer.newAttributeArray("id=" + MenuID + "prev,class=contextNav")));
            stringBuilder.Append(HTMLer.ImgTag(null, "Images/Misc/up.gif", AthenaWebRenderHelper.ResourceManager.GetString("Previous"), null));
            stringBuilder.Append(" " + AthenaWebRenderHelper.ResourceManager.GetString("Previous"));
            stringBuilder.Append(HTMLer.SpanTag(true));
            stringBuilder.Append(HTMLer.DivTag(1, HTMLer.newAttributeArray("class=break contextNav")));
            stringBuilder.Append(HTMLer.DivTag(true));
            stringBuilder.Append(HTMLer.SpanTag(false, HTMLer.newAttributeArray("id=" + MenuID + "title,class=contextTitle")));
            stringBuilder.Append(HTMLer.SpanTag(true));
            stringBuilder.Append(HTMLer.ListTag(false, 1, ListTypes.Unordered, HTMLer.newAttributeArray("id=" + MenuID + "UL")));
            for (int i = 0; i < MenuItems.Count; i++)
            {
                stringBuilder.Append(MenuItems[i].ToString(HTMLer, MenuID));
            }
            // In template mode, a ContextMenuItem built with true is appended after the given
            // items.
            if (MenuID == null)
            {
                stringBuilder.Append(new ContextMenuItem(true).ToString(HTMLer));
            }
            stringBuilder.Append(HTMLer.ListTag(true, 1, ListTypes.Unordered));
            stringBuilder.Append(HTMLer.DivTag(1, HTMLer.newAttributeArray("class=break contextNav")));
            stringBuilder.Append(HTMLer.DivTag(true));
            stringBuilder.Append(HTMLer.SpanTag(false, HTMLer.newAttributeArray("id=" + MenuID + "next,class=contextNav")));
            stringBuilder.Append(AthenaWebRenderHelper.ResourceManager.GetString("Next") + " ");
            stringBuilder.Append(HTMLer.ImgTag(null, "Images/Misc/down.gif", AthenaWebRenderHelper.ResourceManager.GetString("Next"), null));
            stringBuilder.Append(HTMLer.SpanTag(true));
            // The JSON definitions are written only for a named menu, inside a div with the id
            // MenuID plus JSON. Each item is keyed there so the client can read its settings.
            if (MenuID != null)
            {
                stringBuilder.Append(HTMLer.DivTag(1, HTMLer.newAttributeArray("id=" + MenuID + "JSON,class=contextJSON")));
                stringBuilder.Append(HTMLer.JSONObject(false));
                for (int i = 0; i < MenuItems.Count; i++)
                {
                    if (MenuItems[i].IsBreak)
                    {
                        // A break item is written under the key BREAK with a null value instead of
                        // an object. Its trailing flag is true whenever more items follow.
                        stringBuilder.Append(HTMLer.JSONObjectKey(2, "BREAK", null, i < MenuItems.Count - 1));
                    }
                    else
                    {
                        // The item key is MenuItemID unless it still holds the placeholder
                        // "#menuItemID#", in which case the item's index in the list is used
                        // instead.
                        stringBuilder.Append(HTMLer.JSONObjectKey(1, (MenuItems[i].MenuItemID != "#menuItemID#") ? MenuItems[i].MenuItemID : i.ToString(), false, false, true, true));
                        stringBuilder.Append(HTMLer.JSONObject(false));
                        stringBuilder.Append(HTMLer.JSONObjectKey(2, "show", MenuItems[i].Show, true));
                        stringBuilder.Append(HTMLer.JSONObjectKey(2, "event", MenuItems[i].Event, true));
                        stringBuilder.Append(HTMLer.JSONObjectKey(2, "icon1", MenuItems[i].Icon1, true));
                        stringBuilder.Append(HTMLer.JSONObjectKey(2, "icon2", MenuItems[i].Icon2, true));
                        stringBuilder.Append(HTMLer.JSONObjectKey(2, "value", MenuItems[i].Value, true));
                        stringBuilder.Append(HTMLer.JSONObjectKey(2, "divStyle", MenuItems[i].DivStyle, true));
                        // The div class, event and span style keys appear only when non-empty.
                        // Each state is written under its own name as the key, and only when that
                        // name is non-null.
                        if (MenuItems[i].DivClass != "")
                        {
                            stringBuilder.Append(HTMLer.JSONObjectKey(2, "divClass", MenuItems[i].DivClass, true));
                        }
                        if (MenuItems[i].DivEvent != "")
                        {
                            stringBuilder.Append(HTMLer.JSONObjectKey(2, "divEvent", MenuItems[i].DivEvent, true));
                        }
                        if (MenuItems[i].DivSpanStyle != "")
                        {
                            stringBuilder.Append(HTMLer.JSONObjectKey(2, "divSpanStyle", MenuItems[i].DivSpanStyle, true));
                        }
                        if (MenuItems[i].State1Name != null)
                        {
                            stringBuilder.Append(HTMLer.JSONObjectKey(2, MenuItems[i].State1Name, MenuItems[i].State1.ToString(), true));
                        }
                        if (MenuItems[i].State2Name != null)
                        {
                            stringBuilder.Append(HTMLer.JSONObjectKey(2, MenuItems[i].State2Name, MenuItems[i].State2.ToString(), true));
                        }
                        if (MenuItems[i].State3Name != null)
                        {
                            stringBuilder.Append(HTMLer.JSONObjectKey(2, MenuItems[i].State3Name, MenuItems[i].State3.ToString(), true));
                        }
                        if (MenuItems[i].State4Name != null)
                        {
                            stringBuilder.Append(HTMLer.JSONObjectKey(2, MenuItems[i].State4Name, MenuItems[i].State4.ToString(), true));
                        }
                        // hasSubMenu is always the last key of an item object, so it receives
                        // false where the keys before it receive true.
                        stringBuilder.Append(HTMLer.JSONObjectKey(2, "hasSubMenu", MenuItems[i].HasSubMenu.ToString(), false));
                        stringBuilder.Append(HTMLer.JSONObject(true, i < MenuItems.Count - 1));
                    }
                }
                stringBuilder.Append(HTMLer.JSONObject(true));
                stringBuilder.Append(HTMLer.DivTag(true));
            }
            stringBuilder.Append(HTMLer.DivTag(true));
            return stringBuilder.ToString();
        }
        /// <summary>
        /// Serializes a filter lookup result as one object. It holds scalar header fields, then a
        /// Columns array of objects with Desc and Width, then an Items array in which each object
        /// has a FilterCode and a single-line Values array of strings.
        /// </summary>
        public string AthenaAutoFilterLookupsToJSON(HTMLHelper HTMLer, Agora.Athena.AutoFilterLookups.AutoFilterLookupResults.AthenaAFLDynamicListResult AFLResult)
        {
            StringBuilder stringBuilder = new StringBuilder();
            stringBuilder.Append(HTMLer.JSONObject(false));   //JSON #1 Open
            stringBuilder.Append(HTMLer.JSONObjectKey(1, "Category", AFLResult.Category.ToString(), true));
            stringBuilder.Append(HTMLer.JSONObjectKey(1, "DataType", AFLResult.DataType.ToString(), true));
            stringBuilder.Append(HTMLer.JSONObjectKey(1, "IsManditory", AFLResult.IsManditory.ToString(), true));
            stringBuilder.Append(HTMLer.JSONObjectKey(1, "IsSuperField", AFLResult.IsSuperField.ToString(), true));
            stringBuilder.Append(HTMLer.JSONObjectKey(1, "LookupCodePath", AFLResult.LookupCodePath, true));
            stringBuilder.Append(HTMLer.JSONObjectKey(1, "SelectionMode", AFLResult.SelectionMode.ToString(), true));
            stringBuilder.Append(HTMLer.JSONObjectKey(1, "Title", AFLResult.Title, true));
            stringBuilder.Append(HTMLer.JSONObjectKey(1, "CurrentReferenceFrom", AFLResult.CurrentReferenceFrom, true));
            stringBuilder.Append(HTMLer.JSONObjectKey(1, "CurrentReferenceTo", AFLResult.CurrentReferenceTo, true));
            stringBuilder.Append(HTMLer.JSONObjectKey(1, "CurrentValueFrom", AFLResult.CurrentValueFrom, true));
            stringBuilder.Append(HTMLer.JSONObjectKey(1, "CurrentValueTo", AFLResult.CurrentValueTo, true));
            stringBuilder.Append(HTMLer.JSONObjectKey(1, "Columns", false, false, true));

            stringBuilder.Append(HTMLer.JSONArray(false));    //JSON Columns Array Open
            for (int i = 0; i < AFLResult.Columns.Count; i++)
            {
                stringBuilder.Append(HTMLer.JSONObject(false, 2));     //JSON Desc WidthObj Open
                stringBuilder.Append(HTMLer.JSONObjectKey(2, "Desc", AFLResult.Columns[i].Description, true));
                stringBuilder.Append(HTMLer.JSONObjectKey(2, "Width", AFLResult.Columns[i].Width.ToString(), false));
                // The conditional passes false for the last column and true for the others, so
                // only the objects between elements get a separator.
                stringBuilder.Append(HTMLer.JSONObject(true, i == AFLResult.Columns.Count - 1 ? false : true, 2));      //JSON Desc WidthObj Close
            }
            stringBuilder.Append(HTMLer.JSONArray(true, true, 1));     //JSON Columns Array Close

            stringBuilder.Append(HTMLer.JSONObjectKey(1, "Items", false, false, true));

            stringBuilder.Append(HTMLer.JSONArray(false));    //JSON Items Array Open
            for (int i = 0; i < AFLResult.Items.Count; i++)
            {
                stringBuilder.Append(HTMLer.JSONObject(false, 2));     //JSON FilterCodeValue Open
                stringBuilder.Append(HTMLer.JSONObjectKey(2, "FilterCode", AFLResult.Items[i].FilterCode, true));
                stringBuilder.Append(HTMLer.JSONObjectKey(2, "Values", false, false, true));
                stringBuilder.Append(HTMLer.JSONArray(false, false, false));     //JSON Single line Values Array Open
                // Values are escaped, quoted and joined by hand with commas between them. An item
                // with no values produces an empty array.
                for (int j = 0; j < AFLResult.Items[i].Values.Length; j++)
                {
                    stringBuilder.Append("\"");
                    stringBuilder.Append(HTMLer.escapeJSONValue(AFLResult.Items[i].Values[j]));
                    stringBuilder.Append("\"");
                    if (j != AFLResult.Items[i].Values.Length - 1)
                    {
                        stringBuilder.Append(",");
                    }
                }
                stringBuilder.Append(HTMLer.JSONArray(true));    //JSON Single line Values Array Close
                stringBuilder.Append(HTMLer.JSONObject(true, i == AFLResult.Items.Count - 1 ? false : true, 2));       //JSON FilterCodeValue Close
            }
            stringBuilder.Append(HTMLer.JSONArray(true, false, 1));      //JSON Items Array Close
            stringBuilder.Append(HTMLer.JSONObject(true, false));    //JSON #1 Close
            return stringBuilder.ToString();
        }
        /// <summary>
        /// Matches enum member names case-insensitively, so "values" matches a member named Values.
        /// Any string that matches no member returns All. The input must be non-null, because
        /// ToLower is called on it directly.
        /// </summary>
        public AthenaPasteSpecialOptions AthenaPasteSpecialOptionsStringToObj(string pasteSpecialStr)
        {
            foreach (AthenaPasteSpecialOptions option in Enum.GetValues(typeof(AthenaPasteSpecialOptions)))
            {
                if (option.ToString().ToLower() == pasteSpecialStr.ToLower())
                {
                    return option;
                }
            }
            return AthenaPasteSpecialOptions.All;
        }
    }
}
