// Stand-in for the PMDP provider's server side: the repository of export service groups, services (columns,
// parameters, rows) and dimensions, read from repository.xml in the provider folder, e.g.
//   <repository name="Root">
//     <group name="Sales"><service name="Orders" displayName="Orders">
//       <column name="Customer" type="TEXT"/> <column name="Amount" type="DECIMAL" sorting="DESCENDING"/>
//       <parameter name="Country" type="TEXT" condition="EQUAL" column="Country" mandatory="true" list="true"/>
//       <parameter name="Shop" type="TEXT" column="Country" source="SHORTCUT_RESOLVER"><shortcut name="Home" value="DE"/></parameter>
//       <row Customer="Smith" Amount="10.5" Country="DE"/>
//     </service></group>
//     <dimension name="Geo"><hierarchy name="Countries"><node name="EU"><node name="DE"/></node></hierarchy></dimension>
//   </repository>
// Row values are written in the invariant culture, dates as ISO 8601.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace pmdp
{
    internal class Item
    {
        public ExportServiceObjectData data;
        public Item parent;
        public List<Item> children = new List<Item>();
        public List<Dictionary<string, object>> rows = new List<Dictionary<string, object>>();

        public IEnumerable<Item> Children(ExportServiceObjectData_Type type)
        {
            return children.Where(c => c.data.type == type);
        }

        public IEnumerable<Item> Descendants()
        {
            foreach (Item c in children)
            {
                yield return c;
                foreach (Item d in c.Descendants()) yield return d;
            }
        }
    }

    internal class Repository
    {
        public Item root;
        public Dictionary<long, Item> items = new Dictionary<long, Item>();
        private long nextId = 1;

        public static Repository Load(string fileName)
        {
            XElement x = XDocument.Load(fileName).Root;
            Repository r = new Repository();
            r.root = r.Read(x, null, "");
            return r;
        }

        private static string Attr(XElement x, string name, string def = null)
        {
            XAttribute a = x.Attribute(name);
            return a == null ? def : a.Value;
        }

        private static T Enum<T>(XElement x, string name, T def) where T : struct
        {
            string v = Attr(x, name);
            return v == null ? def : (T)System.Enum.Parse(typeof(T), v, true);
        }

        private Item Read(XElement x, Item parent, string path)
        {
            ExportServiceObjectData d;
            string kind = x.Name.LocalName;
            string name = Attr(x, "name", kind == "repository" ? "Root" : null);
            switch (kind)
            {
                case "repository":
                case "group":
                    d = new ExportServiceObjectData { type = ExportServiceObjectData_Type.GROUP };
                    break;
                case "service":
                    d = new ExportServiceObjectData { type = ExportServiceObjectData_Type.SERVICE };
                    break;
                case "column":
                    d = new ExportServiceColumnData
                    {
                        type = ExportServiceObjectData_Type.COLUMN,
                        dataType = Enum(x, "type", ExportServiceObjectData_DataType.TEXT),
                        sorting = Enum(x, "sorting", ExportServiceObjectData_SortingOrder.NONE)
                    };
                    break;
                case "parameter":
                    ExportServiceParameterData p = new ExportServiceParameterData
                    {
                        type = ExportServiceObjectData_Type.PARAMETER,
                        dataType = Enum(x, "type", ExportServiceObjectData_DataType.TEXT),
                        condition = Enum(x, "condition", ExportServiceParameterData_Condition.EQUAL),
                        column = Attr(x, "column", name),
                        isMandatory = Attr(x, "mandatory") == "true",
                        hasRange = Attr(x, "range") == "true",
                        hasList = Attr(x, "list") == "true",
                        hasShortcut = x.Elements("shortcut").Any(),
                        cascadingParent = Attr(x, "cascadingParent"),
                        valueSource = Enum(x, "source", ExportServiceParameterData_ValueSource.NONE),
                        sourceName = Attr(x, "sourceName"),
                        dimension = Attr(x, "dimension"),
                        hierarchy = Attr(x, "hierarchy")
                    };
                    if (Attr(x, "fixed") != null)
                    {
                        p.isFixed = true;
                        p.value = Attr(x, "fixed").Split('|').Select(v => Parse(p.dataType, v)).ToArray();
                    }
                    d = p;
                    break;
                case "shortcut":
                    // a named value of its parameter, e.g. <shortcut name="Home" value="DE"/>
                    d = new LookupValueData { type = ExportServiceObjectData_Type.UNKNOWN, value = Parse(((ExportServiceParameterData)parent.data).dataType, Attr(x, "value", "")) };
                    break;
                case "dimension":
                    d = new DimensionData { type = ExportServiceObjectData_Type.DIMENSION, isFlatList = Attr(x, "flat") == "true" };
                    break;
                case "hierarchy":
                    d = new ExportServiceObjectData { type = ExportServiceObjectData_Type.HIERARCHY };
                    break;
                case "node":
                    d = new ExportServiceObjectData { type = ExportServiceObjectData_Type.NODE };
                    break;
                default:
                    return null;
            }
            d.id = nextId++;
            d.uniqueName = name;
            d.displayName = Attr(x, "displayName", name);
            d.description = Attr(x, "description", "");
            bool inPath = d.type == ExportServiceObjectData_Type.GROUP || d.type == ExportServiceObjectData_Type.SERVICE;
            d.path = parent == null ? "" : (inPath ? (path.Length == 0 ? name : path + "/" + name) : path);
            Item item = new Item { data = d, parent = parent };
            items.Add(d.id, item);
            foreach (XElement c in x.Elements())
            {
                if (c.Name.LocalName == "row") continue;
                Item ci = Read(c, item, d.path);
                if (ci != null) item.children.Add(ci);
            }
            if (d.type == ExportServiceObjectData_Type.SERVICE)
            {
                List<ExportServiceColumnData> columns = item.Children(ExportServiceObjectData_Type.COLUMN).Select(c => (ExportServiceColumnData)c.data).ToList();
                foreach (XElement row in x.Elements("row"))
                {
                    Dictionary<string, object> values = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
                    foreach (ExportServiceColumnData c in columns)
                    {
                        string v = Attr(row, c.uniqueName);
                        values[c.uniqueName] = v == null ? null : Parse(c.dataType, v);
                    }
                    item.rows.Add(values);
                }
            }
            return item;
        }

        // Typed value of a text, as the provider hands it out (dates as Java milliseconds).
        public static object Parse(ExportServiceObjectData_DataType type, string v)
        {
            switch (type)
            {
                case ExportServiceObjectData_DataType.DECIMAL:
                    return decimal.Parse(v, CultureInfo.InvariantCulture);
                case ExportServiceObjectData_DataType.TINYINT:
                case ExportServiceObjectData_DataType.SMALLINT:
                case ExportServiceObjectData_DataType.INTEGER:
                    return int.Parse(v, CultureInfo.InvariantCulture);
                case ExportServiceObjectData_DataType.BIGINT:
                    return long.Parse(v, CultureInfo.InvariantCulture);
                case ExportServiceObjectData_DataType.BOOLEAN:
                    return bool.Parse(v);
                case ExportServiceObjectData_DataType.DATETIME:
                    DateTime t = DateTime.Parse(v, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal);
                    return (t.Ticks - new DateTime(1970, 1, 1).Ticks) / TimeSpan.TicksPerMillisecond;
                default:
                    return v;
            }
        }

        // Finds a group or service by its path (Group/Subgroup[/Service]) or, failing that, by its unique name.
        public Item Find(string pathOrName, ExportServiceObjectData_Type type)
        {
            if (pathOrName == null)
            {
                return type == ExportServiceObjectData_Type.GROUP ? root : null;
            }
            Item[] all = root.Descendants().Where(i => i.data.type == type).ToArray();
            return all.FirstOrDefault(i => string.Equals(i.data.path, pathOrName, StringComparison.OrdinalIgnoreCase))
                ?? all.FirstOrDefault(i => string.Equals(i.data.uniqueName, pathOrName, StringComparison.OrdinalIgnoreCase));
        }

        public Item FindDimension(string uniqueName)
        {
            return root.Children(ExportServiceObjectData_Type.DIMENSION).FirstOrDefault(i => i.data.uniqueName == uniqueName);
        }
    }
}
