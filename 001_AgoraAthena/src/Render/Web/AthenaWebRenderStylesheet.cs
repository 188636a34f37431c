/*
 * Collects the CSS rules for one rendered page and returns the class name a caller should put on
 * an element. Generated styles are deduplicated by their declaration text, so equal style strings
 * share one class. Rules whose name contains "." or "#" are stored under the style text plus a CSS
 * comment holding that name, so the same declarations can appear under several selectors. ToString
 * writes every rule, either without the declarations marked "[IE]" or with only those
 * declarations.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace Agora.Athena.Render.Web
{
    /// <summary>
    /// Wrapper Class for a CSS stylesheet.
    /// </summary>
    public class AthenaWebRenderStylesheet
    {
        #region Variables
        private Dictionary<String, string> Styles = new Dictionary<String, string>();
        private bool _IsDebug = false;
        /// <summary>
        /// Prefix put before generated class names, so classes from different pages do not share a
        /// name.
        /// </summary>
        String _PageStr = "";
        #endregion

        #region Constructors
        public AthenaWebRenderStylesheet(): base()
        {
        }
        public AthenaWebRenderStylesheet(bool IsDebug, String PageStr)
            : base()
        {
            this._IsDebug = IsDebug;
            _PageStr = PageStr;
        }

        #endregion

        #region Interface
        public int Count
        {
            get
            {
                return Styles.Count;
            }
        }
        public String Add(string StyleString)
        {
            // The generated name uses the current entry count, so entries added through either
            // overload advance the numbering; after two entries the next new style is named s2
            // before the page prefix.
            return Add("s"+Styles.Count, StyleString);
        }
        /// <summary>
        /// Adds a new stylesheet string to the stylesheet.
        /// Returns the class name to use for the style
        /// </summary>
        public String Add(string StyleClassName, string StyleString)
        {
            // Null or empty style text adds nothing and returns "".
            if (StyleString != null && StyleString.Length > 0)
            {
                int _IsClass = (StyleClassName.IndexOf(".") > -1 || StyleClassName.IndexOf("#") > -1) ? 1 : 0;
                if (_IsClass == 1 || !Styles.ContainsKey(StyleString))
                {
                    if (_IsClass == 0)
                    {
                        // Example: with page text p1 and four entries, Add("color:red;") stores
                        // key "color:red;" with value p1s4 and returns p1s4. A later Add with the
                        // same text returns p1s4 again without adding an entry.
                        StyleClassName = _PageStr + StyleClassName;
                       
                        Styles.Add(StyleString, StyleClassName);
                    }
                    else if (_IsClass == 1)
                    {
                        if (!Styles.ContainsKey(StyleString + "/*" + StyleClassName + "*/")
                            || !Styles.ContainsValue(StyleClassName))
                        {
                            Styles.Add(StyleString + "/*" + StyleClassName + "*/", StyleClassName);
                        }
                    }

                }
                else
                {
                    // Reuses the class already registered for identical declaration text; the
                    // StyleClassName passed in is dropped.
                    StyleClassName = Styles[StyleString];
                }
                // Keeps only the part after the last "." and then after the last "#", so
                // ".dataTable .hdr" returns "hdr", the form used in a class attribute.
                if (StyleClassName.LastIndexOf(".") > -1)
                {
                    StyleClassName = StyleClassName.Substring(StyleClassName.LastIndexOf(".") + 1, StyleClassName.Length - StyleClassName.LastIndexOf(".") - 1);
                }
                 if (StyleClassName.LastIndexOf("#") > -1)
                {
                    StyleClassName = StyleClassName.Substring(StyleClassName.LastIndexOf("#") + 1, StyleClassName.Length - StyleClassName.LastIndexOf("#") - 1);
                }
                return StyleClassName;

            }
            return "";

        }
       
        public override string  ToString()
        {
 	        return  ToString(false);
        }
        /// <summary>
        /// Allows us to output just IE stylesheet attributes for IEOnly stylesheets.
        /// In this case the attribute name is [IE]/*attrname:value*/;
        /// </summary>
        public String ToString(bool ReturnIEOnly)
        {
            StringBuilder _SB = new StringBuilder();
            String _StyleString = null;
            String _StyleClassName = null;
            String[] _Styles = null;
            foreach (KeyValuePair<String, string> _Style in Styles)
            {
                _StyleString = _Style.Key;
                _StyleClassName = _Style.Value;

                // Only rules containing [IE] are filtered declaration by declaration; other rules
                // are kept whole in normal mode and dropped in IE-only mode.
                if (_StyleString.IndexOf("[IE]") > -1)
                {
                    // Example: "color:red;[IE]zoom:1;" becomes "color:red;" in normal mode and
                    // "zoom:1;" in IE-only mode, once doubled and leading semicolons are removed.
                    _Styles = _StyleString.Split(';');
                    foreach (string sItem in _Styles)
                    {
                        if (!ReturnIEOnly && sItem.IndexOf("[IE]") > -1)
                        {
                            _StyleString = _StyleString.Replace(sItem, "");
                        }
                        else if (ReturnIEOnly)
                        {
                            if (sItem.IndexOf("[IE]") > -1)
                            {
                                _StyleString = _StyleString.Replace(sItem, sItem.Replace("[IE]", ""));
                            }
                            else if (sItem.Length > 0)
                            {
                                _StyleString = _StyleString.Replace(sItem, "");
                            }
                        }
                        _StyleString = _StyleString.Replace(";;", ";");
                        if (_StyleString.IndexOf(";") == 0)
                        {
                            _StyleString = _StyleString.Substring(1, _StyleString.Length - 1);
                        }
                    }
                    // A rule left holding only the marker is dropped.
                    if (_StyleString == "[IE]")
                    {
                        _StyleString = "";
                    }
                }
                else if (ReturnIEOnly)
                {
                    _StyleString = "";
                }
                if (_StyleString.Length > 0)
                {
                    // Names with . or # are written as full selectors, while generated names are
                    // scoped under .dataTable, as in ".dataTable .p1s0{...}"; debug mode puts a
                    // tab before each rule and CRLF after it.
                    if (_StyleClassName.IndexOf(".") > -1 || _StyleClassName.IndexOf("#") > -1)
                    {
                        if (_IsDebug) _SB.Append("\t");
                        _SB.Append(_StyleClassName);
                        _SB.Append("{");
                        _SB.Append(_StyleString);
                        _SB.Append("}");
                        if (_IsDebug) _SB.Append("\r\n");
                    }
                    else
                    {
                        if (_IsDebug) _SB.Append("\t");
                        _SB.Append(".dataTable .");
                        _SB.Append(_StyleClassName);
                        _SB.Append("{");
                        _SB.Append(_StyleString);
                        _SB.Append("}");
                        if (_IsDebug) _SB.Append("\r\n");
                    }
                }
            }
            return _SB.ToString();
        }
        #endregion
    }
}
