/*
 * Builds a drop-down menu of web jumps for one button in a sibling report frame. Page_Load reads
 * the wjc count, the button name and values named wj0, wj1 and so on, and joins them into a
 * tab-delimited string. writeJumpsContextMenu turns that string into menu links, which go into a
 * hidden div. An inline script in the response then finds the button in
 * parent.frames['reportFrame'], replaces any earlier menu for it with a copy of the div, and
 * places it under the button inside the report area.
 */
using System;

    public class webJump : System.Web.UI.Page
    {
        protected void Page_Load(object sender, System.EventArgs args)
        {
            // Convert.ToInt32 returns 0 for a missing wjc, so without it nothing below runs; a
            // non-numeric value throws instead.
            int nWebJumpCount = System.Convert.ToInt32(Request["wjc"]);
            string strBtnName = Request["btnName"];
            string vJump = System.String.Empty;
            string webJumpHMTL = System.String.Empty;
            bool isMSIE = false;
            string userAgent = Request.ServerVariables["HTTP_USER_AGENT"];
            if (userAgent != null &&  userAgent.IndexOf("MSIE") > 0)
            {
                isMSIE = true;
            }
            if (nWebJumpCount > 0)
            {
                // Get from Request object
                int i = 0, j = 0;
                // The index i counts only matched wj keys, so wjN is found when it follows
                // wj0 to wjN-1 in the key list.
                string[] Keys = Request.Params.AllKeys;
                foreach(string key in Keys)
                {
                    string wji = "wj" + i;
                    string keyT = key.Trim();
                  if ( wji == keyT )
                  {
                     string vTemp = Request[key];
                     // The index and HTML-encoded value of each matched key are written straight
                     // into the response, ahead of the menu div.
                     Response.Write( i );
                     Response.Write( Server.HtmlEncode( vTemp ) + "<br/>" );
                     // Members are joined by two tabs, and each reads text, tab, index, tab, text;
                     // for wj0=A and wj1=B, vJump becomes A, tab, 0, tab, A, two tabs, B, tab, 1,
                     // tab, B.
                     if ( i > 0 )
                         vJump += "\t\t";
                     vJump += vTemp + "\t" + i;

                     // A null value still adds its index but no second copy of the text, and it is
                     // not counted in j.
                     if ( vTemp != null )
                     {
                         vJump = vJump + "\t" + vTemp;
                         j++;
                     }
                     i++;
                  }

                  // Only non-null values count toward wjc, so the scan stops after that many; if
                  // fewer are found, every key is scanned.
                  if ( j >= nWebJumpCount )
                    break;
                }

               Response.Write( "Rendered:" + Server.HtmlEncode( vJump ) );

                webJumpHMTL = writeJumpsContextMenu( strBtnName, vJump,
                                            System.String.Empty, System.String.Empty, isMSIE );
                Response.Write( "<div id=\"wj\" style=\"visibility:hidden;\">" + webJumpHMTL + "</div>" );

               // Encoded for use inside the single-quoted JavaScript strings of the script below.
               string jsBtnName = System.Web.HttpUtility.JavaScriptStringEncode( strBtnName );
               Response.Write( "\n<script>\n" );
               Response.Write( "rewrite();\n" );
               Response.Write( "function rewrite()\n" );
               Response.Write( "{\n" );
               Response.Write( "    var reportFrame = parent.frames['reportFrame'];\n" );
               Response.Write( "    if ( reportFrame == null )\n" );
               Response.Write( "        return;\n" );
               // The report frame must define hidesingleDiv; it is called before the new menu is
               // built and again on every later click on that frame's body.
               Response.Write( "    reportFrame.hidesingleDiv();\n" );
               Response.Write( "    var reportFrameDoc = reportFrame.document;\n" );
               Response.Write( "    var btn = reportFrameDoc.getElementById('" + jsBtnName + "');\n" );
               Response.Write( "    if ( btn == null)\n" );
               Response.Write( "        return;\n" );
               Response.Write( "    var anchor = btn.parentNode;\n" );
               Response.Write( "    var insert = null;\n" );
               // Walks up from the button's parent: a TD ends the walk, as does any ancestor whose
               // inline position is set and not static; otherwise insert trails one level behind
               // anchor.
               Response.Write( "    while ( anchor != null )\n" );
               Response.Write( "    {\n" );
               Response.Write( "        // here we search for a parent TD element\n" );
               Response.Write( "        // for hyperlinks with dropdown menu that would be the anchor from which to get\n" );
               Response.Write( "        // positioning information for the menu\n" );
               Response.Write( "        if ( anchor.tagName == 'TD' )\n" );
               Response.Write( "        {\n" );
               Response.Write( "            if ( insert == null )\n" );
               Response.Write( "                insert = btn;\n" );
               Response.Write( "            break;\n" );
               Response.Write( "        }\n" );
               Response.Write( "        // here we search for a parent object that is not embedded in the text normal flow \n" );
               Response.Write( "        // (style position:[absolute|relative|fixed] but NOT static or default (which would be static))\n" );
               Response.Write( "        // for button objects with dropdown menu that would be the anchor from which to get\n" );
               Response.Write( "        // positioning information for the menu\n" );
               Response.Write( "        if ( anchor.style!=null && anchor.style.position!=null && anchor.style.position!='static' && anchor.style.position!='' )\n" );
               Response.Write( "        {\n" );
               Response.Write( "            // where to insert the dropdown menu\n" );
               Response.Write( "            insert = anchor;\n" );
               Response.Write( "            // for a button the position info has been moved to the contained img-tag\n" );
               Response.Write( "            // go about and search for an abs-positioned img-tag to get correct positioning info\n" );
               // Inside a positioned ancestor, btn is swapped for its first absolutely positioned
               // img, so the menu is placed from that image's offsets.
               Response.Write( "            var imgs = anchor.getElementsByTagName(\"img\");\n" );
               Response.Write( "            if ( imgs!=null && imgs.length>0 )\n" );
               Response.Write( "            {\n" );
               Response.Write( "                for (i = 0; i < imgs.length; i++)\n" );
               Response.Write( "                {\n" );
               Response.Write( "                    var img = imgs[i];\n" );
               Response.Write( "                    if ( img.style!=null && img.style.position!=null && img.style.position=='absolute' )\n" );
               Response.Write( "                    {\n" );
               Response.Write( "                        btn = img;\n" );
               Response.Write( "                        break;\n" );
               Response.Write( "                    }\n" );
               Response.Write( "                }\n" );
               Response.Write( "            }\n" );
               Response.Write( "            break;\n" );
               Response.Write( "        }\n" );
               Response.Write( "        insert = anchor;\n" );
               Response.Write( "        anchor = anchor.parentNode;\n" );
               Response.Write( "    }\n" );
               // removeNode is a legacy Internet Explorer method; any exception here is swallowed,
               // so the insert below still runs.
               Response.Write( "    try\n" );
               Response.Write( "    {\n" );
               Response.Write( "        var btnMenu = reportFrameDoc.getElementById('ie5menu" + jsBtnName + "');\n" );
               Response.Write( "        if ( btnMenu )\n" );
               Response.Write( "        {\n" );
               Response.Write( "            btnMenu.removeNode(true);\n" );
               Response.Write( "        }\n" );
               Response.Write( "    }catch(ex){} \n" );
               // If the walk stopped at once on the button's own TD, insert is the button; on its
               // own positioned parent, insert is that parent.
               Response.Write( "    insert.insertAdjacentHTML( 'afterEnd', document.getElementById('wj').innerHTML );\n" );
               Response.Write( "    var btnMenu = reportFrameDoc.getElementById('ie5menu" + jsBtnName + "');\n" );
               Response.Write( "    if ( btnMenu )\n" );
               Response.Write( "    {\n" );
               Response.Write( "        btnMenu.style.visibility = \"visible\";\n" );
               // Places the menu below the button: with anchor.offsetTop 100, btn.offsetTop 20 and
               // btn.offsetHeight 18, top is 138.
               Response.Write( "        btnMenu.style.top = anchor.offsetTop + btn.offsetTop + btn.offsetHeight;\n" );
               Response.Write( "        btnMenu.style.left = anchor.offsetLeft + btn.offsetLeft;\n" );

               Response.Write( "        var reportDIV = reportFrameDoc.getElementById('report');\n" );
               // If the menu's bottom, measured against the report div and its scroll, passes the
               // div's visible bottom, the menu moves up by the excess: y 500 and h 450 lift it by
               // 50.
               Response.Write( "        y = reportDIV.offsetTop + btnMenu.offsetTop + btnMenu.offsetHeight - reportDIV.scrollTop;\n" );
               Response.Write( "        h = reportDIV.offsetTop + reportDIV.clientHeight;\n" );
               Response.Write( "        if ( y > h )\n" );
               Response.Write( "            btnMenu.style.top = btnMenu.offsetTop - (y - h);\n" );

               // The same clamp applies to the right edge, using widths and horizontal scroll.
               Response.Write( "        x = reportDIV.offsetLeft + btnMenu.offsetLeft + btnMenu.offsetWidth - reportDIV.scrollLeft;\n" );
               Response.Write( "        w = reportDIV.offsetLeft + reportDIV.clientWidth;\n" );
               Response.Write( "        if ( x > w )\n" );
               Response.Write( "            btnMenu.style.left = btnMenu.offsetLeft - (x - w);\n" );

               Response.Write( "    }\n " );


               Response.Write( "    reportFrameDoc.body.onclick = reportFrame.hidesingleDiv;\n" );
               Response.Write( "}\n" );
               Response.Write( "</script>\n" );
            }
         }
        /// <summary>
        /// Turns the tab-delimited jump string into an absolutely positioned div of links, each
        /// calling DoWebJumpClick with the button name and a jump index.
        /// </summary>
        private string writeJumpsContextMenu( string btnName, string vJump,
                                              string sBackground, string sAlign, bool isMSIE )
        {
            System.Text.StringBuilder sb = new System.Text.StringBuilder();

            // An empty jump string or button name yields an empty string, so the hidden div
            // written by Page_Load is empty.
            if ( vJump.Length == 0 )
                return string.Empty;
            if ( btnName.Length == 0 )
                return string.Empty;

            // Only the part before the first run of four tabs is used; members inside it are split
            // on two tabs.
            string[] vGroups = vJump.Split( new string[] { "\t\t\t\t" }, System.StringSplitOptions.None );
            sb.Append( "<!-- " );
            sb.Append( Server.HtmlEncode(btnName) );
            sb.Append( "-->" );
            // The script finds this div as ie5menu plus the JavaScript-encoded name, so the ids
            // agree when neither encoding changes the name, as with letters and digits.
            sb.Append( "<div id=\"ie5menu" );
            sb.Append( Server.HtmlEncode(btnName) );
            sb.Append( "\" class=\"skin1\" style=\"position:absolute; z-index:1000; top:0; left:0;\" >" );
            string[] vMembers = vGroups[0].Split( new string[] { "\t\t" }, System.StringSplitOptions.None );

            foreach ( string kitem in vMembers )
            {
                // A member A, tab, 0, tab, A gives text A and index 0, so DoWebJumpClick('A',0);
                // members whose second field is missing or not an integer are skipped, and a tab
                // inside the text shifts the fields.
                string[] row = kitem.Split( new char[] { '\t' } );
                int jumpIndex;
                if ( row.Length > 1 && int.TryParse( row[1], out jumpIndex ) )
                {
                     sb.Append( "\t<div class=\"divmenuitems\" style=\"width:100%;\"><a class=\"menuitems\" href=\"javascript:DoWebJumpClick('" );
                     // The name is escaped for the JavaScript string, then % becomes %25 because
                     // javascript: URLs are percent-decoded before they run, then HTML-encoded for
                     // the href attribute.
                     sb.Append( Server.HtmlEncode(System.Web.HttpUtility.JavaScriptStringEncode(btnName).Replace("%", "%25")) );
                     sb.Append( "'," );
                     sb.Append( jumpIndex );
                     sb.Append( ")\">" );
                     // Only the first field is shown, HTML-encoded; the third copy of the text is
                     // not read here.
                     sb.Append( Server.HtmlEncode(row[0]) );
                     sb.Append( "</a></div>"); 
                }
            }
            sb.Append( "</div>" );
            return sb.ToString();
        }
    }
