/*
 * Turns dragged or pasted data into text for insertion. The data holds either preview-pane XML
 * under the "PreviewXML" format or an array of tree nodes under the ITreeNodeExt2[] type name.
 * Each path shows InsertElementsForm unless Ctrl is held, then writes the items in the chosen
 * format. Items are separated by tab, CRLF or comma, and a comma list is wrapped in braces.
 * Preview data is tried first and tree data second; the tree path reads members through an
 * IMemberDataReader that the shared helper closes. ContainsAllowedData applies the same two checks
 * without converting.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Data;
using System.Windows.Forms;

using Torvodex.Reporting.Common;
using Torvodex.ListControls;

using Torvodex.Olap.ObjectModel;
using Torvodex.Reporting.DatabaseObjectModel;


namespace Torvodex.Reporting.Forms.InsertElements
{
    public class InsertElementsManager
    {
        /// <summary>
        /// Returns true when either source produced text, or when info.ShowOlapBrowser is set, in
        /// which case converted stays empty.
        /// </summary>
        public static bool GetConvertedData(InsertElementsInfo info, out string converted)
        {
            converted = string.Empty;

            // allowing silent copying using CTRL pressed
            // outputs the current item without choosing other formats
            bool silent = false; 
            // Only Ctrl with no other modifier counts, since ModifierKeys must equal Keys.Control
            // exactly.
            if (Control.ModifierKeys == Keys.Control)
            {
              silent = true;
            }

            if (GetConvertedPreviewPaneData(info, out converted, silent))
            {
                return true;
            }

            if (GetConvertedOlapPaneData(info, out converted, silent))
            {
                return true;
            }

            if (info.ShowOlapBrowser)
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Reads the Elements XML, fills info's option flags and attribute names for the form, then
        /// builds one entry per Element child in the chosen format. Returns false when the data is
        /// not preview XML, its root is not Elements, or the dialog is cancelled.
        /// </summary>
        private static Boolean  GetConvertedPreviewPaneData(InsertElementsInfo info, out String converted, Boolean silent)
        {
            converted = String.Empty;

            if (false == ContainsPreviewPaneData(info.Data))
            {
                return false;
            }

            String xmlString = (String)info.Data.GetData("PreviewXML");
            XmlLoader loader = new XmlLoader(xmlString, false);

            if (!loader.NodeName.Equals("Elements"))
            {
                return false;
            }

            loader.SelectElement("Elements");

            Int32 itemsCount;
            // Several items enable the direction option and exactly one enables the insert-name
            // option. Without a Count attribute, both flags keep their current values.
            if (loader.ReadAttribute("Count", out itemsCount))
            {
                info.DirectionOptionEnabled = itemsCount > 1;
                info.InsertNameOptionEnabled = itemsCount == 1;
            }

            // The Attributes child lists the attribute names the form offers; the array is sized
            // from its Count and filled in child order.
            loader.SelectElement("Attributes");
            Int32 attributesCount;
            loader.ReadAttribute("Count", out attributesCount);
            info.Attributes = new String[attributesCount];
            Int32 i = 0;
            loader.ForEachChildElement(delegate
            {
                loader.ReadElement(out info.Attributes[i]);
                i += 1;
            });
            // Returns to the Elements node so that the later ForEachChildElement walks the
            // elements, not the attribute names.
            loader.UnselectElement();

            using (InsertElementsForm form = new InsertElementsForm(info))
            {
                // allowing silent copying using CTRL pressed
                if (silent || (DialogResult.OK == form.ShowDialog(info.AppContext.MainWindow)))
                {
                    // In silent mode the form was never shown, so its Tag is read as constructed.
                    var outputFormatData = form.Tag as InsertElementsForm.Data;

                    // The delimiter stays empty for any output type not matched below, so items
                    // are then joined with nothing between them.
                    String delimiter = String.Empty;

                    var convertedText = new StringBuilder(1024);

                    if (outputFormatData.OutputType == InsertElementsForm.OutputType.Horizontal)
                    {
                        delimiter = "\t";
                    }
                    else if (outputFormatData.OutputType == InsertElementsForm.OutputType.Vertical)
                    {
                        delimiter = "\r\n";
                    }
                    else if (outputFormatData.OutputType == InsertElementsForm.OutputType.SubsetDefinition)
                    {
                        delimiter = ",";

                        // Braces are added only when loader.NodesCount is above one; otherwise the
                        // subset output has none.
                        if (loader.NodesCount > 1)
                        {
                            convertedText.Append("{");
                        }
                    }

                    loader.ForEachChildElement(delegate
                    {
                        // Skips children that are not named Element, such as the Attributes list.
                        if (loader.NodeName.CompareTo("Element") != 0)
                        {
                            return;
                        }

                        string outValue = string.Empty;

                        if (outputFormatData.OutputFormat == InsertElementsForm.OutputFormat.UniqueName)
                        {
                            loader.ReadAttribute("UniqueName", out outValue);
                            convertedText.Append(outValue);
                        }
                        else if (outputFormatData.OutputFormat == InsertElementsForm.OutputFormat.Name)
                        {
                            loader.ReadAttribute("Name", out outValue);
                            convertedText.Append(outValue);
                        }
                        else if (outputFormatData.OutputFormat == InsertElementsForm.OutputFormat.Caption)
                        {
                            loader.ReadAttribute("Caption", out outValue);
                            convertedText.Append(outValue);
                        }
                        else if (outputFormatData.OutputFormat == InsertElementsForm.OutputFormat.Attribute)
                        {
                            // Walks the element's child values in order and stops once the one at
                            // AttributeIndex is read. For example, AttributeIndex 1 stops after
                            // the second child, leaving its text in outValue. With fewer children,
                            // outValue holds the last one read.
                            int attrCount = 0;

                            loader.ForEachChildElement(delegate
                            {
                                loader.ReadElement(out outValue);

                                int index = attrCount;
                                attrCount += 1;

                                if (index == outputFormatData.AttributeIndex)
                                {
                                    return false; //Stop execution.
                                }
                                return true; //Continue.
                            });

                            convertedText.Append(outValue);
                        }

                        convertedText.Append(delimiter);
                    });

                    // Cuts the trailing delimiter, so "A\tB\t" becomes "A\tB"; an empty delimiter
                    // removes nothing.
                    if (convertedText.Length > 0)
                    {
                        convertedText.Remove(convertedText.Length - delimiter.Length, delimiter.Length);
                    }

                    if (outputFormatData.OutputType == InsertElementsForm.OutputType.SubsetDefinition &&
                      loader.NodesCount > 1)
                    {
                        convertedText.Append("}");
                    }

                    converted = convertedText.ToString();

                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Converts the first dragged tree node: it picks a member reader from the node's UserData,
        /// then writes either the object's own name (ObjectName output) or one entry per member.
        /// Returns false when no tree data is present, no reader is found, or the dialog is
        /// cancelled.
        /// </summary>
        private static Boolean GetConvertedOlapPaneData(InsertElementsInfo info, out String converted, Boolean silent)
        {
            converted = String.Empty;

            if (false == ContainsOlapPaneData(info.Data))
            {
                return false;
            }

            // Unlike the preview path, both options are enabled regardless of item count.
            info.DirectionOptionEnabled = info.InsertNameOptionEnabled = true;

            using (InsertElementsForm form = new InsertElementsForm(info))
            {
                // allowing silent copying using CTRL pressed
                if (silent || (DialogResult.OK == form.ShowDialog(info.AppContext.MainWindow)))
                {
                    var outputFormatData = form.Tag as InsertElementsForm.Data;
                    Object rawData = info.Data.GetData(typeof(ITreeNodeExt2[]).FullName);
                    ITreeNodeExt2[] nodes = rawData as ITreeNodeExt2[];
                    // Only the first node is used; the rest of the array is ignored.
                    ITreeNodeExt2 node = nodes[0];

                    String delimiter = String.Empty;
                    StringBuilder convertedText = new StringBuilder(4096);
                    IMemberDataReader reader = null; //member reader

                    if (node != null)
                    {

                        // The checks run in sequence and each match replaces reader, so if
                        // UserData implements several of these interfaces the last match wins. A
                        // dimension contributes the members of its default hierarchy.
                        IDimension dimension = node.UserData as IDimension;
                        if (null != dimension)
                        {
                            IHierarchy hierarchy = dimension.Hierarchies[dimension.DefaultHierarchyUniqueName];
                            if (null != hierarchy)
                            {
                                reader = hierarchy.Members;
                            }
                        }

                        IHierarchy hierarchy2 = node.UserData as IHierarchy;
                        if (null != hierarchy2)
                        {
                            reader = hierarchy2.Members;
                        }

                        IList list = node.UserData as IList;
                        if (null != list)
                        {
                            reader = list.Calculate(false);
                        }

                        ILevel level = node.UserData as ILevel;
                        if (null != level)
                        {
                            reader = level.Members;
                        }

                        ISet set = node.UserData as ISet;
                        if (null != set)
                        {
                            reader = set.Members;
                        }
                    }

                    // Reached when the first node is null or its UserData is none of the five
                    // types.
                    if (null == reader)
                    {
                        return false;
                    }

                    if (outputFormatData.OutputType == InsertElementsForm.OutputType.Horizontal)
                    {
                        delimiter = "\t";
                    }
                    else if (outputFormatData.OutputType == InsertElementsForm.OutputType.Vertical)
                    {
                        delimiter = "\r\n";
                    }
                    else if (outputFormatData.OutputType == InsertElementsForm.OutputType.SubsetDefinition)
                    {
                        delimiter = ",";

                        // Unlike the preview path, braces are added whatever the member count.
                        convertedText.Append("{");
                    }
                    else if (outputFormatData.OutputType == InsertElementsForm.OutputType.ObjectName)
                    {
                        // ObjectName outputs the object's own name, not its members, so the reader
                        // is closed when a name is returned.
                        IOlapObject obj = node.UserData as IOlapObject;
                        if (null != obj)
                        {
                            if (outputFormatData.OutputFormat == InsertElementsForm.OutputFormat.Caption)
                            {
                                reader.Close();
                                converted = obj.DisplayName;
                                return true;
                            }
                            else if (outputFormatData.OutputFormat == InsertElementsForm.OutputFormat.UniqueName)
                            {
                                reader.Close();
                                converted = obj.UniqueName;
                                return true;
                            }
                        }

                        // Reached when UserData is not an IOlapObject or the format is neither
                        // Caption nor UniqueName; a list then gives its unique name. Anything else
                        // falls through to member listing with an empty delimiter.
                        IList list2 = node.UserData as IList;
                        if (null != list2)
                        {
                            reader.Close();
                            converted = list2.UniqueName;
                            return true;
                        }
                    }

                    // The helper always returns true, so the closing brace follows any member
                    // list; an empty set in SubsetDefinition gives "{}".
                    if (GetConvertedData(reader, outputFormatData.OutputFormat, delimiter, convertedText))
                    {
                        if (outputFormatData.OutputType == InsertElementsForm.OutputType.SubsetDefinition)
                        {
                            convertedText.Append("}");
                        }

                        converted = convertedText.ToString();

                        return true;
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// Appends each member's caption, unique name or first column, each followed by the
        /// delimiter, then drops the last delimiter and closes the reader. A format outside these
        /// three appends only delimiters. Always returns true; for example, members A and B with
        /// "," give "A,B".
        /// </summary>
        private static bool GetConvertedData(IMemberDataReader reader, InsertElementsForm.OutputFormat format,
          String delimiter, StringBuilder converted)
        {
            bool hasItems = false;

            while (reader.Read())
            {
                if (format == InsertElementsForm.OutputFormat.Caption)
                {
                    converted.Append(reader.MEMBER_CAPTION);
                }
                else if (format == InsertElementsForm.OutputFormat.UniqueName)
                {
                    converted.Append(reader.MEMBER_UNIQUE_NAME);
                }
                else if (format == InsertElementsForm.OutputFormat.Attribute)
                {
                    // The first column is taken after moving the enumerator onto it.
                    var columns = reader.Columns.GetEnumerator();
                    if (columns.MoveNext())
                    {
                        converted.Append(columns.Current);
                    }
                }
                converted.Append(delimiter);
                hasItems = true;
            }

            if (hasItems)
            {
                // Runs only when a member was written, so the caller's opening brace is never cut
                // off.
                converted.Remove(converted.Length - delimiter.Length, delimiter.Length);
            }

            // The reader is closed here on every path, so callers must not read from it
            // afterwards.
            reader.Close();

            return true;
        }

        /// <summary>
        /// True when either kind of data is present; these are the same checks the two conversion
        /// paths use.
        /// </summary>
        public static Boolean ContainsAllowedData(IDataObject data)
        {
            return ContainsOlapPaneData(data) ||
                   ContainsPreviewPaneData(data);
        }

        private static Boolean ContainsPreviewPaneData(IDataObject data)
        {
            // Preview data is recognised by XML text starting with "<Elements"; the root name is
            // checked again when converting.
            String xmlString = (String)data.GetData("PreviewXML");

            if ((xmlString != null) && xmlString.StartsWith("<Elements"))
            {
                return true;
            }

            return false;
        }

        private static Boolean ContainsOlapPaneData(IDataObject data)
        {
            // Tree data is stored under the full type name of ITreeNodeExt2[].
            Object objectData = data.GetData(typeof(ITreeNodeExt2[]).FullName);

            if (null == objectData)
            {
                return false;
            }

            ITreeNodeExt2[] nodes = objectData as ITreeNodeExt2[];

            // Only the first node decides, and only the five UserData types that the conversion
            // path can read members from count.
            ITreeNodeExt2 node = nodes[0];

            if (null != node)
            {
                IDimension dimension = node.UserData as IDimension;
                if (null != dimension)
                {
                    return true;
                }

                IHierarchy hierarchy = node.UserData as IHierarchy;
                if (null != hierarchy)
                {
                    return true;
                }

                IList list = node.UserData as IList;
                if (null != list)
                {
                    return true;
                }

                ILevel level = node.UserData as ILevel;
                if (null != level)
                {
                    return true;
                }

                ISet set = node.UserData as ISet;
                if (null != set)
                {
                    return true;
                }
            }

            return false;
        }
    }
}
