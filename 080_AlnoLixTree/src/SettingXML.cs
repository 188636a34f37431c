/*
 * Extracts localized display names, descriptions and value choices from a Setting's XML
 * definition. The Setting overloads use the XML when XMLDefinition is non-empty, and otherwise
 * fall back to the object's own Name or Description. The string overloads parse the XML and return
 * null when it is null, cannot be parsed or has no matching entry. Every lookup picks the language
 * the same way: the requested culture, or the current UI culture when that is null or empty, then
 * the parent culture of its specific culture, then "en".
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Globalization;

namespace AlnoLix.Tree
{
    /// <summary>
    /// Helper functions to get Setting object localized name and description.
    /// </summary>
    public class SettingXML
    {
        /// <summary>
        /// Constructor.
        /// </summary>
        private SettingXML()
        {
        }

        /// <summary>
        /// Returns localized Setting.XMLDefinition DisplayName entry for desired language.
        /// </summary>
        public static string Name(Setting obj, string culture)
        {
            // Starts empty, so a null Setting gives an empty string, while the XML overload can
            // still return null when no language entry matches.
            string name = string.Empty;

            if (obj != null)
            {
                if (!string.IsNullOrEmpty(obj.XMLDefinition))
                {
                    name = Name(obj.XMLDefinition, culture);
                }
                else
                {
                    name = obj.Name;
                }
            }

            return name;
        }

        /// <summary>
        /// Returns localized DisplayName entry of input XML.
        /// </summary>
        public static string Name(string XML, string culture)
        {
            // Stays null when XML is null, parsing fails, or no language entry is found; every
            // exception below is swallowed by the empty catch.
            string name = null;

            if (XML != null)
            {
                try
                {
                    using (System.IO.StringReader r = new System.IO.StringReader(XML))
                    using (XmlTextReader xmlReader = new XmlTextReader(r))
                    {
                        // With no resolver, no external DTDs or entities are fetched while the
                        // definition is parsed.
                        xmlReader.XmlResolver = null;

                        // parse turns on at a Setting element and display at a DisplayName
                        // element; only elements met after both are collected as language entries,
                        // keyed by their lowercased element name.
                        bool parse = false;
                        bool display = false;
                        string key = string.Empty;
                        SortedList<string, string> list = new SortedList<string, string>();

                        bool break_loop = false;
                        // Reading stops after the DisplayName end element, so elements after it
                        // never add entries.
                        while (xmlReader.Read() && !break_loop)
                        {
                            switch (xmlReader.NodeType)
                            {
                                case XmlNodeType.Element: // The node is an Element.
                                    if (xmlReader.Name == "Setting")
                                    {
                                        parse = true;
                                    }
                                    else if (xmlReader.Name == "DisplayName")
                                    {
                                        display = true;
                                    }
                                    else if (parse)
                                    {
                                        if (display)
                                        {
                                            key = xmlReader.Name.ToLowerInvariant();
                                            // The key is added with no value yet; a second element
                                            // with the same lowercased name makes Add throw, which
                                            // ends in the empty catch and a null name.
                                            list.Add(key, null);
                                        }
                                    }
                                    break;
                                case XmlNodeType.EndElement: //Display end of element.
                                    if (xmlReader.Name == "DisplayName")
                                    {
                                        break_loop = true;
                                    }
                                    break;
                                case XmlNodeType.Text: //Display the text in each element.
                                    // Only the first text node after a language element is stored,
                                    // since key is cleared right after; text with no pending key
                                    // is ignored. Example: <de>Titel</de> stores "de" → "Titel".
                                    if (key != string.Empty)
                                    {
                                        list[key] = xmlReader.Value;
                                        key = string.Empty;
                                    }
                                    break;
                                case XmlNodeType.Attribute:
                                    break;
                            }
                        }

                        // An element that had no text keeps a null value, which GetValue can
                        // return as the match.
                        name = GetValue(list, culture);
                    }
                }
                catch
                {
                }
            }

            return name;
        }

        /// <summary>
        /// Returns localized Setting.XMLDefinition Description entry for desired language.
        /// </summary>
        public static string Description(Setting obj, string culture)
        {
            string description = string.Empty;

            if (obj != null)
            {
                if (!string.IsNullOrEmpty(obj.XMLDefinition))
                {
                    description = Description(obj.XMLDefinition, culture);
                }
                else
                {
                    description = obj.Description;
                }
            }

            return description;
        }

        /// <summary>
        /// Returns localized Description entry of input XML.
        /// </summary>
        public static string Description(string XML, string culture)
        {
            string description = null;

            if (XML != null)
            {
                try
                {
                    XmlDocument doc = new XmlDocument();
                    doc.XmlResolver = null;
                    doc.LoadXml(XML);

                    // Only a Setting root element is searched, and only its first direct child
                    // named Description is localized.
                    if (doc != null && doc.DocumentElement.Name == "Setting")
                    {
                        for (int descIndex = 0; descIndex < doc.DocumentElement.ChildNodes.Count; descIndex++)
                        {
                            if (doc.DocumentElement.ChildNodes[descIndex].Name == "Description")
                            {
                                description = GetValue(doc.DocumentElement.ChildNodes[descIndex], culture);
                                break;
                            }
                        }
                    }
                }
                catch
                {
                }
            }

            return description;
        }

        /// <summary>
        /// Returns all possible Setting.Value pairs defined in ValueRange.
        /// </summary>
        public static SortedList<string, string> Values(string XML, string culture)
        {
            // Stays null when the root is not Setting or has no ValueRange child; with several
            // ValueRange children each replaces the list, so only the last one's pairs remain.
            SortedList<string, string> list = null;

            if (XML != null)
            {
                try
                {
                    XmlDocument doc = new XmlDocument();
                    doc.XmlResolver = null;
                    doc.LoadXml(XML);
                    if (doc != null && doc.DocumentElement.Name == "Setting")
                    {
                        for (int descIndex = 0; descIndex < doc.DocumentElement.ChildNodes.Count; descIndex++)
                        {
                            if (doc.DocumentElement.ChildNodes[descIndex].Name == "ValueRange")
                            {
                                list = new SortedList<string, string>();
                                for (int valIndex = 0; valIndex < doc.DocumentElement.ChildNodes[descIndex].ChildNodes.Count; valIndex++)
                                {
                                    // Each ValueRange child adds one pair keyed by its Value
                                    // attribute; an exception here, such as a duplicate Value, is
                                    // swallowed below and the entries added so far are returned.
                                    GetValuePair(doc.DocumentElement.ChildNodes[descIndex].ChildNodes[valIndex], culture, ref list);
                                }
                            }
                        }
                    }
                }
                catch
                {
                }
            }

            return list;
        }

        #region Private helper functions

        /// <summary>
        /// Adds one pair to result: the node's Value attribute mapped to the inner text of its
        /// child chosen by language, trying the exact culture name first, then the parent culture
        /// name, then "en"; a node with no matching child adds nothing.
        /// </summary>
        private static void GetValuePair(XmlNode node, string culture, ref SortedList<string, string> result)
        {
            string lang = culture;
            if (lang == null) lang = System.Threading.Thread.CurrentThread.CurrentUICulture.Name;
            else if (lang.Length == 0) lang = System.Threading.Thread.CurrentThread.CurrentUICulture.Name;

            // The culture name is used as an element name, so it must match in case, unlike the
            // lowercased keys in the list overload.
            XmlNode child = node.SelectSingleNode(lang);
            if (child == null)
            {
                try
                {
                    // An unknown culture name makes CreateSpecificCulture throw; the catch leaves
                    // child null so the "en" fallback still runs.
                    CultureInfo info = CultureInfo.CreateSpecificCulture(lang);
                    if (info != null)
                    {
                        child = node.SelectSingleNode(info.Parent.Name);
                    }
                }
                catch (Exception)
                {
                }
            }

            if (child == null)
            {
                child = node.SelectSingleNode("en");
            }

            if (child != null)
            {
                result.Add(
                    node.Attributes["Value"].Value,
                    child.InnerText
                    );
            }
        }

        /// <summary>
        /// Returns localized XML entry value.
        /// </summary>
        private static string GetValue(XmlNode node, string culture)
        {
            // Returns the inner text of the node's child chosen in the same order as GetValuePair,
            // or null when none of the three lookups matches.
            string result = null;

            string lang = culture;
            if (lang == null) lang = System.Threading.Thread.CurrentThread.CurrentUICulture.Name;
            else if (lang.Length == 0) lang = System.Threading.Thread.CurrentThread.CurrentUICulture.Name;

            XmlNode child = node.SelectSingleNode(lang);
            if (child == null)
            {
                try
                {
                    CultureInfo info = CultureInfo.CreateSpecificCulture(lang);
                    if (info != null)
                    {
                        child = node.SelectSingleNode(info.Parent.Name);
                    }
                }
                catch (Exception)
                {
                }
            }

            if (child == null)
            {
                child = node.SelectSingleNode("en");
            }

            if (child != null)
            {
                result = child.InnerText;
            }

            return result;
        }

        /// <summary>
        /// Returns localized entry from input list.
        /// </summary>
        private static string GetValue(SortedList<string, string> list, string culture)
        {
            string result = null;

            string lang = culture;
            if (lang == null) lang = System.Threading.Thread.CurrentThread.CurrentUICulture.Name;
            else if (lang.Length == 0) lang = System.Threading.Thread.CurrentThread.CurrentUICulture.Name;

            // Keys were stored lowercased, so the culture is lowercased to match. Example: culture
            // "de-CH" tries "de-ch", then the parent "de", then "en".
            if (list.ContainsKey(lang.ToLowerInvariant()))
            {
                result = list[lang.ToLowerInvariant()];
            }
            else
            {
                try
                {
                    CultureInfo info = CultureInfo.CreateSpecificCulture(lang);
                    if (info != null && list.ContainsKey(info.Parent.Name.ToLowerInvariant()))
                    {
                        result = list[info.Parent.Name.ToLowerInvariant()];
                    }
                }
                catch (Exception)
                {
                }
                // The "en" fallback also runs when the parent lookup threw or found nothing.
                if (result == null && list.ContainsKey("en"))
                {
                    result = list["en"];
                }
            }

            return result;
        }

        #endregion Private helper functions
    }
}
