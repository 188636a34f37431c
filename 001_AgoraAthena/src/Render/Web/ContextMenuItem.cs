/*
 * Describes one entry of a context menu and renders it as an HTML list-item fragment through an
 * HTMLHelper. The constructors only fill public fields, and ToString reads them to build the
 * markup. An item is either a separator or a link holding a sub-menu arrow image, an icon image,
 * nested icon divs with the text, and a text span with an optional checkbox. Field defaults are
 * "#...#" tokens, so an item that keeps them renders markup that still contains those tokens.
 */
using System.Text;
using Agora.Athena;
using Agora.Athena.Render.Web;

namespace Agora.Athena.Render.Web {
    public class ContextMenuItem {

        /// <summary>
        /// ToString compares MenuItemID with this exact token to choose between a checkbox token
        /// and a real input element.
        /// </summary>
        public string MenuItemID = "#menuItemID#";
        public string Show = "isStandalone:isFrameset";
        public string Text = "#menuItemText#";
        public string Event = "";
        public string Value = "";
        public string Icon1 = "#menuItemIcon1#";
        public string Icon2 = "#menuItemIcon2#";
        public string DivStyle = "font-family:#menuItemIconDivStyle#";
        public string DivClass = "#menuItemDivClass#";
        public string DivEvent = "";
        public string DivSpanStyle = "font-family:#menuItemIconDivSpanStyle#";
        public string DivParentStyle = "font-family:#menuItemIconParentStyle#";
        public bool IsBreak;
        public bool HasSubMenu;
        public bool HasCheckbox;

        /// <summary>
        /// Up to four named boolean states; each longer constructor chains to the next shorter one
        /// and adds one more name and value pair.
        /// </summary>
        public string State1Name = "defaultState";
        public bool State1 = true;
        public string State2Name;
        public bool State2 = false;
        public string State3Name;
        public bool State3 = false;
        public string State4Name;
        public bool State4 = false;

        /// <summary>
        /// Keeps every token default and turns on HasCheckbox; this is the only constructor that
        /// does, so only its items render a checkbox.
        /// </summary>
        public ContextMenuItem() {

            HasCheckbox = true;

        }
        /// <summary>
        /// With true, ToString emits just an empty list item with class break; the other fields
        /// keep their token defaults.
        /// </summary>
        public ContextMenuItem(bool newIsBreak) {

            IsBreak = newIsBreak;

        }
        /// <summary>
        /// A null show keeps the default, and null icons fall back to Images/transparent.gif. Text,
        /// Event, Value and DivStyle are taken as given, even when null. DivClass and the span and
        /// parent styles are cleared so that no tokens stay in the rendered divs.
        /// </summary>
        public ContextMenuItem(string newMenuItemID, string newShow, string newText, string newEvent, string newValue, string newIcon1, string newIcon2, string newDivStyle, bool newHasSubMenu) {

            MenuItemID = newMenuItemID;
            if (newShow != null) Show = newShow;
            Text = newText;
            Event = newEvent;
            Value = newValue;
            if (newIcon1 == null) Icon1 = "Images/transparent.gif"; else Icon1 = newIcon1;
            if (newIcon2 == null) Icon2 = "Images/transparent.gif"; else Icon2 = newIcon2;
            DivStyle = newDivStyle;
            DivClass = "";
            DivSpanStyle = "";
            DivParentStyle = "";
            HasSubMenu = newHasSubMenu;

        }
        /// <summary>
        /// Sets the first state on top of the base constructor, replacing the "defaultState" and
        /// true defaults.
        /// </summary>
        public ContextMenuItem(string newMenuItemID, string newShow, string newText, string newEvent, string newValue, string newIcon1, string newIcon2, string newDivStyle, bool newHasSubMenu, string newState1Name, bool newState1) :
                                this(newMenuItemID, newShow, newText, newEvent, newValue, newIcon1, newIcon2, newDivStyle, newHasSubMenu) {

            State1Name = newState1Name;
            State1 = newState1;

        }
        public ContextMenuItem(string newMenuItemID, string newShow, string newText, string newEvent, string newValue, string newIcon1, string newIcon2, string newDivStyle, bool newHasSubMenu, string newState1Name, bool newState1, string newState2Name, bool newState2) :
                                this(newMenuItemID, newShow, newText, newEvent, newValue, newIcon1, newIcon2, newDivStyle, newHasSubMenu, newState1Name, newState1) {

            State2Name = newState2Name;
            State2 = newState2;

        }
        public ContextMenuItem(string newMenuItemID, string newShow, string newText, string newEvent, string newValue, string newIcon1, string newIcon2, string newDivStyle, bool newHasSubMenu, string newState1Name, bool newState1, string newState2Name, bool newState2, string newState3Name, bool newState3) :
                                this(newMenuItemID, newShow, newText, newEvent, newValue, newIcon1, newIcon2, newDivStyle, newHasSubMenu, newState1Name, newState1, newState2Name, newState2) {

            State3Name = newState3Name;
            State3 = newState3;

        }
        public ContextMenuItem(string newMenuItemID, string newShow, string newText, string newEvent, string newValue, string newIcon1, string newIcon2, string newDivStyle, bool newHasSubMenu, string newState1Name, bool newState1, string newState2Name, bool newState2, string newState3Name, bool newState3, string newState4Name, bool newState4) :
                                this(newMenuItemID, newShow, newText, newEvent, newValue, newIcon1, newIcon2, newDivStyle, newHasSubMenu, newState1Name, newState1, newState2Name, newState2, newState3Name, newState3) {

            State4Name = newState4Name;
            State4 = newState4;

        }

        /// <summary>
        /// Passing a null MenuID concatenates as an empty string, so the element ids become
        /// MenuItemID plus their suffixes.
        /// </summary>
        public string ToString(HTMLHelper HTMLer) {

            return ToString(HTMLer, null);

        }

        /// <summary>
        /// MenuID prefixes every id. For example, MenuID "ctx" with MenuItemID "copy" gives the
        /// link "ctxcopy", the arrow "ctxcopySubArrow", the icon "ctxcopyIcon" and the div
        /// "ctxcopyIconDiv".
        /// </summary>
        public string ToString(HTMLHelper HTMLer, string MenuID) {

            StringBuilder h = new StringBuilder();

            if (IsBreak == false) {

                h.Append(HTMLer.ListItemTag(false, 2, true));

                h.Append(HTMLer.LinkTag("#", null, MenuID + MenuItemID, null));

                // The arrow image is emitted for every item; HasSubMenu only adds the
                // display:block style.
                h.Append(HTMLer.ImgTag(MenuID + MenuItemID + "SubArrow", "Images/ContextMenu/subarrow.gif", "", "subArrow", (HasSubMenu == false ? null : HTMLer.newAttributeArray("style=display:block"))));

                h.Append(HTMLer.ImgTag(MenuID + MenuItemID + "Icon", Icon1, Text, null, 16, 16));

                h.Append(HTMLer.DivTag(2, HTMLer.newAttributeArray("style=" + DivParentStyle)));
                // Attributes are given as comma-separated name=value pairs. The title repeats
                // Text, and the class joins iconDiv with DivClass.
                h.Append(HTMLer.DivTag(2, HTMLer.newAttributeArray("id=" + MenuID + MenuItemID + "IconDiv,class=iconDiv " + DivClass + ",title=" + Text + ",style=" + DivStyle)));
                h.Append(HTMLer.SpanTag(false, HTMLer.newAttributeArray("class=divText,style=" + DivSpanStyle)));
                h.Append(Text);
                h.Append(HTMLer.SpanTag(true));
                // Closes the span, then the inner div, then the parent div, in reverse of the
                // order they were opened.
                h.Append(HTMLer.DivTag(true));
                h.Append(HTMLer.DivTag(true));

                h.Append(HTMLer.SpanTag(false, HTMLer.newAttributeArray("class=text")));
                if (HasCheckbox == true) {
                    // An item still carrying the ID token gets the "#menuItemCheckBox#" token; any
                    // other ID gets an input whose id is the prefixed item id.
                    if (MenuItemID == "#menuItemID#") {
                        h.Append("#menuItemCheckBox#");
                    } else {
                        h.Append("<input type=\"checkbox\" id=\"" + MenuID + MenuItemID + "\" />");
                    }
                }
                // The non-breaking space separates the checkbox from the label text.
                h.Append("&nbsp;" + Text);
                h.Append(HTMLer.SpanTag(true));

                h.Append(HTMLer.LinkTag(true));


                h.Append(HTMLer.ListItemTag(true, 2, true));

            } else {

                // A separator is rendered as an empty list item with class break.
                h.Append(HTMLer.ListItemTag(false, 2, true, HTMLer.newAttributeArray("class=break")));
                h.Append(HTMLer.ListItemTag(true, 2, true));

            }

            return h.ToString();

        }


    }
}
