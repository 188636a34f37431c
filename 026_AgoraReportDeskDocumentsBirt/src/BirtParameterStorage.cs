/*
 * Turns the parameter definitions of a BIRT report design into an object tree and saves that tree
 * in a versioned binary form. The XML constructor walks the design and hands each
 * scalar-parameter, parameter-group and cascading-parameter-group element to a class that reads up
 * to its own end tag. All of them receive one shared query list, so scalar parameters with
 * identical query text share one BirtQueryStorageItem and record their IDs in its numbered slots.
 * ToBytes and the byte-array constructor use the same layout: a version byte, the top-level
 * parameters (each an ID/name/kind header plus a kind-specific payload), then the queries.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.IO;

namespace Agora.ReportDesk.Documents.Birt
{
    public class BirtParameterStorage
    {
        /// <summary>
        /// This is a byte constant, so Write picks the one-byte overload that ReadByte reads back.
        /// Data that starts with any other value is rejected on load.
        /// </summary>
        const byte Version = 4; //Version Based Checking

        List<BirtParameterBase> _parameters = new List<BirtParameterBase>();
        /// <summary>
        /// Shared with every scalar parameter during parsing. A scalar's QueryIndex points into
        /// this list, so the order of the list must be kept when it is saved and loaded.
        /// </summary>
        List<BirtQueryStorageItem> _querys = new List<BirtQueryStorageItem>();
        
        /// <summary>
        /// The buffer is read directly as text, so characters outside ASCII are kept as they are.
        /// Only top-level parameter elements are read, and each sub-parser consumes its
        /// own element.
        /// </summary>
        public BirtParameterStorage(string parameterBuffer)
        {
            XmlTextReader r = new XmlTextReader(new StringReader(parameterBuffer));
            // Clearing the resolver stops the parser from fetching external DTDs or entities.
            r.XmlResolver = null;

            while(r.Read())
            {
                switch(r.NodeType)
                {
                    case XmlNodeType.Element:

                        // Each decoder returns with the reader on its element's end tag, so scalar
                        // parameters nested inside groups are not seen again here.
                        if(r.Name == "scalar-parameter")
                        {
                            DecodeBirtScalarParameter(r);
                        }
                        else if(r.Name == "parameter-group")
                        {
                            DecodeBirtParameterGroup(r);
                        }
                        else if(r.Name == "cascading-parameter-group")
                        {
                            DecodeBirtCascadingParameterGroup(r);
                        }

                        break;

                    case XmlNodeType.EndElement:
                        
                        // Depth 0 is the end tag of the root element, which ends parsing.
                        if(r.Depth == 0)
                            return;
                        
                        break;
                }
            }
        }

        /// <summary>
        /// Mirrors ToBytes field by field. A wrong first byte throws before anything else is read,
        /// and a truncated buffer makes the reader throw EndOfStreamException.
        /// </summary>
        public BirtParameterStorage(byte[] data)
        {
            BinaryReader br = new BinaryReader(new MemoryStream(data));

            if(br.ReadByte() != Version)
            {
                throw new Exception("Invalid Parameter Storage Version");
            }

            int count = br.ReadInt32();

            for(int z = 0; z < count; z++)
            {
                _parameters.Add(BirtParameterBase.FromBinaryReader(br));
            }

            count = br.ReadInt32();

            for(int z = 0; z < count; z++)
            {
                _querys.Add(BirtQueryStorageItem.FromBinaryReader(br));
            }
        }

        /// <summary>
        /// Layout: a version byte, an Int32 parameter count, each parameter record, an Int32 query
        /// count, then each query record. Strings use BinaryWriter's length-prefixed encoding.
        /// </summary>
        public byte[] ToBytes()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);
            
            bw.Write(Version);

            bw.Write(_parameters.Count);

            for(int z = 0; z < _parameters.Count; z++)
            {
                _parameters[z].ToBinaryWriter(bw);
            }

            bw.Write(_querys.Count);

            for(int z = 0; z < _querys.Count; z++)
            {
                _querys[z].ToBinaryWriter(bw);   
            }

            return ms.ToArray();
        }

        private void DecodeBirtScalarParameter(XmlTextReader r)
        {
            _parameters.Add(new BirtScalarParameter(r, _querys));
        }

        private void DecodeBirtParameterGroup(XmlTextReader r)
        {
            _parameters.Add(new BirtParameterGroup(r, _querys));
        }

        private void DecodeBirtCascadingParameterGroup(XmlTextReader r)
        {
            _parameters.Add(new BirtCascadingParameterGroup(r, _querys));
        }

        public List<BirtParameterBase> Parameters
        {
            get
            {
                return _parameters;
            }
        }

        public List<BirtQueryStorageItem> Querys
        {
            get
            {
                return _querys;
            }
        }

        /// <summary>
        /// Tries each top-level entry in order. A miss inside Find throws and the exception is
        /// swallowed, so the first match wins. A scalar matches its own ID, while a group searches
        /// only its child scalars, so a group's own ID is never matched. Throws when nothing
        /// matches, including when the list is empty.
        /// </summary>
        public BirtParameterBase Find(int ID)
        {
            for(int z = 0; z < _parameters.Count; z++)
            {
                try
                {
                    return _parameters[z].Find(ID);
                }
                catch(Exception)
                {
                }
            }

            throw new Exception("Not Found");
        }

        /// <summary>
        /// Calls the base Find(string), which compares only a top-level entry's own name with
        /// case-sensitive ordinal equality, so scalars inside groups are never found by name.
        /// </summary>
        public BirtParameterBase Find(string name)
        {
            for(int z = 0; z < _parameters.Count; z++)
            {
                try
                {
                    return _parameters[z].Find(name);
                }
                catch(Exception)
                {
                }
            }

            throw new Exception("Not Found");
        }
    }

    /// <summary>
    /// Shared header for every parameter kind: ID, name and a kind tag. FromBinaryReader uses the
    /// tag to pick the subclass before that subclass reads its own payload.
    /// </summary>
    public abstract class BirtParameterBase
    {
        /// <summary>
        /// Stored as a single byte. The declared order fixes the codes 0, 1 and 2, which saved data
        /// depends on.
        /// </summary>
        public enum ParameterTypes : int{Scalar = 0, Group, Cascading}

        string _name;
        int _id;
        ParameterTypes _type;

        public BirtParameterBase(string name, int id, ParameterTypes type)
        {
            _id = id;
            _name = name;
            _type = type;
        }

        public ParameterTypes Type
        {
            get
            {
                return _type;
            }
        }
        public string Name
        {
            get
            {
                return _name;
            }
        }
        public int ID
        {
            get
            {
                return _id;
            }
        }

        /// <summary>
        /// Reads the header written by ToBinaryWriter, builds an empty instance of the matching
        /// kind through its (name, id) constructor, then lets that instance read its payload. A
        /// kind byte outside 0 to 2 throws.
        /// </summary>
        public static BirtParameterBase FromBinaryReader(BinaryReader br)
        {
            int id = br.ReadInt32();
            string name = br.ReadString();
            ParameterTypes type = (ParameterTypes)br.ReadByte();

            BirtParameterBase parameter;

            switch(type)
            {
                case ParameterTypes.Scalar:
                    parameter = new BirtScalarParameter(name, id);
                    break;
                case ParameterTypes.Group:
                    parameter = new BirtParameterGroup(name, id);
                    break;
                case ParameterTypes.Cascading:
                    parameter = new BirtCascadingParameterGroup(name, id);
                    break;
                default:
                    throw new Exception("Unsupported parameter type");
            }

            parameter.ParameterFromBinaryReader(br);

            return parameter;
        }

        /// <summary>
        /// The header is written first so FromBinaryReader can choose the subclass. Whatever
        /// ParameterToBinaryWriter writes must be read back in the same order by
        /// ParameterFromBinaryReader.
        /// </summary>
        public void ToBinaryWriter(BinaryWriter bw)
        {
            bw.Write(_id);
            bw.Write(_name);
            bw.Write((byte)_type);

            this.ParameterToBinaryWriter(bw);
        }

        /// <summary>
        /// Not virtual, so a group matches only its own name and never a child's. A miss throws an
        /// exception instead of returning null.
        /// </summary>
        public BirtParameterBase Find(string name)
        {
            if(_name.Equals(name))
            {
                return this;
            }
            else
            {
                throw new Exception("Not Found");
            }
        }

        public abstract void ParameterToBinaryWriter(BinaryWriter bw);
        public abstract void ParameterFromBinaryReader(BinaryReader br);

        /// <summary>
        /// Each kind decides what an ID matches. A miss must throw, because the storage-level Find
        /// relies on the exception to move on to the next entry.
        /// </summary>
        public abstract BirtParameterBase Find(int ID);
    }

    /// <summary>
    /// An ordered set of scalar parameters kept together, plus the data-set mode, prompt text and
    /// single data set name read from the design.
    /// </summary>
    public class BirtCascadingParameterGroup : BirtParameterBase
    {
        public enum DataSetModes{Single, Multiple}

        DataSetModes _dataSetMode;
        string _singleDataSet;
        string _promptText = "";
        List<BirtScalarParameter> _parameters = new List<BirtScalarParameter>();

        public BirtCascadingParameterGroup(string name, int id) : base(name, id, ParameterTypes.Cascading)
        {
        }

        /// <summary>
        /// Takes the name and id attributes of the current start element; int.Parse throws if id is
        /// missing or not a number. Then reads child properties up to the end tag at this element's
        /// depth.
        /// </summary>
        public BirtCascadingParameterGroup(XmlTextReader r, List<BirtQueryStorageItem> querys)
            : base(r["name"], int.Parse(r["id"]), ParameterTypes.Cascading)
        {
            _dataSetMode = DataSetModes.Single;
            _singleDataSet = "";

            int depth = r.Depth;
            string property = "";

            while(r.Read())
            {
                switch(r.NodeType)
                {
                    case XmlNodeType.Element:

                        // Reset on every start element, so text is taken only when it sits
                        // directly in a property element.
                        property = "";

                        if(r.Name == "parameters")
                        {
                            // DecodeParameters returns on </parameters>, which is deeper than this
                            // group, so the depth check below does not end the group early.
                            DecodeParameters(r, querys);
                        }
                        else if(r.Name == "property")
                        {
                            property = r["name"];
                        }
                        
                        break;

                    case XmlNodeType.Text:

                        if(property == "dataSet")
                        {
                            _singleDataSet = r.Value;
                        }
                        else if(property == "promptText")
                        {
                            _promptText = r.Value;
                        }
                        else if(property == "dataSetMode")
                        {
                            _dataSetMode = ToDataSetMode(r.Value);
                        }

                        break;

                    case XmlNodeType.EndElement:

                        if(r.Depth == depth)
                            return;

                        break;
                }
            }
        }

        /// <summary>
        /// Only the exact text multiple selects Multiple; any other value falls back to Single.
        /// </summary>
        public static DataSetModes ToDataSetMode(string dataSetMode)
        {
            if(dataSetMode == "multiple")
            {
                return DataSetModes.Multiple;
            }

            return DataSetModes.Single;
        }

        /// <summary>
        /// Called with the reader on &lt;parameters&gt;. Collects each scalar-parameter child, each
        /// of which reads up to its own end tag, and stops at the matching &lt;/parameters&gt;.
        /// </summary>
        void DecodeParameters(XmlTextReader r, List<BirtQueryStorageItem> querys)
        {
            int depth = r.Depth;

            while(r.Read())
            {
                switch(r.NodeType)
                {
                    case XmlNodeType.Element:

                        if(r.Name == "scalar-parameter")
                        {
                            _parameters.Add(new BirtScalarParameter(r, querys));
                        }

                        break;

                    case XmlNodeType.EndElement:

                        if(depth == r.Depth)
                            return;

                        break;
                }
            }
        }

        public string SingleDataSet
        {
            get
            {
                return _singleDataSet;
            }
        }
        public string PromptText
        {
            get
            {
                return _promptText;
            }
        }
        public DataSetModes DataSetMode
        {
            get
            {
                return _dataSetMode;
            }
        }
        public List<BirtScalarParameter> Parameters
        {
            get
            {
                return _parameters;
            }
        }

        /// <summary>
        /// Searches only the child scalars by ID; the group's own ID is not compared.
        /// </summary>
        public override BirtParameterBase Find(int ID)
        {
            for(int z = 0; z < _parameters.Count; z++)
            {
                if(_parameters[z].ID == ID)
                {
                    return _parameters[z];
                }
            }

            throw new Exception("Not Found");
        }

        /// <summary>
        /// Payload: the mode byte, prompt text, data set name, an Int32 child count, then each
        /// child as a full record with its own header.
        /// </summary>
        public override void ParameterToBinaryWriter(BinaryWriter bw)
        {
            bw.Write((byte)_dataSetMode);
            bw.Write(_promptText);
            bw.Write(_singleDataSet);

            bw.Write(_parameters.Count);

            for(int z = 0; z < _parameters.Count; z++)
            {
                _parameters[z].ToBinaryWriter(bw);
            }
        }
        public override void ParameterFromBinaryReader(BinaryReader br)
        {
            _dataSetMode = (DataSetModes)br.ReadByte();
            _promptText = br.ReadString();
            _singleDataSet = br.ReadString();

            int count = br.ReadInt32();

            _parameters = new List<BirtScalarParameter>();

            for(int z = 0; z < count; z++)
            {
                // Children were written with full headers, so they are read back through
                // FromBinaryReader and cast to scalar.
                _parameters.Add(BirtParameterBase.FromBinaryReader(br) as BirtScalarParameter);
            }
        }
    }

    /// <summary>
    /// A named set of scalar parameters with a display name and no data-set settings.
    /// </summary>
    public class BirtParameterGroup : BirtParameterBase
    {
        string _displayName = "";
        List<BirtScalarParameter> _parameters = new List<BirtScalarParameter>();

        public BirtParameterGroup(string name, int id) : base(name, id, ParameterTypes.Group)
        {
        }

        /// <summary>
        /// Same reading pattern as the cascading group: the name and id attributes, then a
        /// displayName text-property and a parameters block, up to the group's end tag.
        /// </summary>
        public BirtParameterGroup(XmlTextReader r, List<BirtQueryStorageItem> querys)
            : base(r["name"], int.Parse(r["id"]), ParameterTypes.Group)
        {
            int depth = r.Depth;
            string property = "";

            while(r.Read())
            {
                switch(r.NodeType)
                {
                    case XmlNodeType.Element:

                        property = "";

                        if(r.Name == "text-property")
                        {
                            // Only the text-property named displayName is kept; the text of any
                            // other text-property is ignored because property stays empty.
                            if(r["name"] == "displayName")
                            {
                                property = "displayName";
                            }
                        }
                        else if(r.Name == "parameters")
                        {
                            DecodeParameters(r, querys);
                        }

                        break;

                    case XmlNodeType.Text:

                        if(property == "displayName")
                        {
                            _displayName = r.Value;
                        }

                        break;

                    case XmlNodeType.EndElement:

                        if(r.Depth == depth)
                            return;

                        break;
                }
            }
        }

        /// <summary>
        /// Stops at the matching &lt;/parameters&gt; and leaves the reader there for the caller's
        /// next Read.
        /// </summary>
        void DecodeParameters(XmlTextReader r, List<BirtQueryStorageItem> querys)
        {
            int depth = r.Depth;

            while(r.Read())
            {
                switch(r.NodeType)
                {
                    case XmlNodeType.Element:

                        if(r.Name == "scalar-parameter")
                        {
                            _parameters.Add(new BirtScalarParameter(r, querys));
                        }

                        break;

                    case XmlNodeType.EndElement:

                        if(depth == r.Depth)
                            return;

                        break;
                }
            }
        }

        public List<BirtScalarParameter> Parameters
        {
            get
            {
                return _parameters;
            }
        }

        public string DisplayName
        {
            get
            {
                return _displayName;
            }
        }

        public override BirtParameterBase Find(int ID)
        {
            for(int z = 0; z < _parameters.Count; z++)
            {
                if(_parameters[z].ID == ID)
                {
                    return _parameters[z];
                }
            }

            throw new Exception("Not Found");
        }

        /// <summary>
        /// Payload: the display name, an Int32 child count, then each child with its full header.
        /// </summary>
        public override void ParameterToBinaryWriter(BinaryWriter bw)
        {
            bw.Write(_displayName);
            bw.Write(_parameters.Count);

            for(int z = 0; z < _parameters.Count; z++)
            {
                _parameters[z].ToBinaryWriter(bw);
            }
        }

        public override void ParameterFromBinaryReader(BinaryReader br)
        {
            _displayName = br.ReadString();

            int count = br.ReadInt32();

            _parameters = new List<BirtScalarParameter>();

            for(int z = 0; z < count; z++)
            {
                _parameters.Add(BirtParameterBase.FromBinaryReader(br) as BirtScalarParameter);
            }
        }
    }

    /// <summary>
    /// One parameter as defined in the design: value type, data type and control type, five flags,
    /// prompt and default value, optional static list values, and an optional link to a slot of a
    /// shared query.
    /// </summary>
    public class BirtScalarParameter : BirtParameterBase
    {
        public enum ValueTypes { Static, Dynamic }

        public enum DataTypes { Boolean, DateTime, Decimal, Float, Integer, String }

        public enum ControlTypes { TextBox, ComboBox, ListBox, RadioButton }

        /// <summary>
        /// A struct, so each list entry is an independent copy of the value being built in
        /// DecodeSelectionList.
        /// </summary>
        public struct ListValue
        {
            public ListValue(string Value, string Label)
            {
                this.Value = Value;
                this.Label = Label;
            }

            public string Value;
            public string Label;

            /// <summary>
            /// Shows the label, or the raw value when the label is empty.
            /// </summary>
            public override string ToString()
            {
                if(Label.Length == 0)
                {
                    return Value;
                }

                return Label;
            }
        }

        ValueTypes _valueType;
        string _defaultValue;

        string _dataSetName;
        string _valueExpression;
        string _promptText;

        /// <summary>
        /// _hasQuery becomes true once a position property is read. _queryPosition is the 1-based
        /// placeholder slot in the query, and _queryIndex is the entry in the shared query list.
        /// </summary>
        bool _hasQuery;
        int _queryPosition;
        int _queryIndex;

        DataTypes _dataType;
        ControlTypes _controlType;
        List<ListValue> _listValues;

        bool _mustMatch;
        bool _allowNull;
        bool _allowBlank;
        bool _hidden;
        bool _concealValue;

        public BirtScalarParameter(string name, int id) : base(name, id, ParameterTypes.Scalar)
        {
        }

        /// <summary>
        /// Every field gets a default first, so properties missing from the design keep it. Reading
        /// stops at the end tag at this element's depth.
        /// </summary>
        public BirtScalarParameter(XmlTextReader r, List<BirtQueryStorageItem> querys)
            : base(r["name"], int.Parse(r["id"]), ParameterTypes.Scalar)
        {
            int depth = r.Depth;
            string property = "";

            _valueType = ValueTypes.Static;
            _defaultValue = "";
            _controlType = ControlTypes.TextBox;
            _dataType = DataTypes.String;
            _mustMatch = false;
            _allowNull = false;
            _promptText = "";
            _dataSetName = "";
            _allowBlank = false;
            _valueExpression = "";
            _concealValue = false;
            _hidden = false;
            _listValues = new List<ListValue>();

            while(r.Read())
            {
                switch(r.NodeType)
                {
                    case XmlNodeType.Element:

                        // Reset on every start element. The name attribute of a property,
                        // expression or text-property element chooses where the next text goes; a
                        // list-property is read whole by DecodeSelectionList.
                        property = "";

                        if(r.Name == "property")
                        {
                            property = r["name"];
                        }
                        else if(r.Name == "expression")
                        {
                            property = r["name"];
                        }
                        else if(r.Name == "text-property")
                        {
                            property = r["name"];
                        }
                        else if(r.Name == "list-property")
                        {
                            DecodeSelectionList(r);
                        }

                        break;

                    case XmlNodeType.Text:

                        if(property == "valueType")
                        {
                            _valueType = ToValueType(r.Value);
                        }
                        else if(property == "dataType")
                        {
                            _dataType = ToDataType(r.Value);
                        }
                        else if(property == "controlType")
                        {
                            _controlType = ToControlType(r.Value);
                        }
                        else if(property == "defaultValue")
                        {
                            _defaultValue = r.Value;
                        }
                        else if(property == "promptText")
                        {
                            _promptText = r.Value;
                        }
                        else if(property == "mustMatch")
                        {
                            // bool.Parse accepts true or false in any letter case and throws on
                            // any other text, which applies to every flag here.
                            _mustMatch = bool.Parse(r.Value);
                        }
                        else if(property == "dataSetName")
                        {
                            _dataSetName = r.Value;
                        }
                        else if(property == "valueExpr")
                        {
                            _valueExpression = r.Value;
                        }
                        else if(property == "allowNull")
                        {
                            _allowNull = bool.Parse(r.Value);
                        }
                        else if(property == "hidden")
                        {
                            _hidden = bool.Parse(r.Value);
                        }
                        else if(property == "concealValue")
                        {
                            _concealValue = bool.Parse(r.Value);
                        }
                        else if(property == "position")
                        {
                            // position must come before queryText in the design, because the
                            // attach step below reads _queryPosition at that moment.
                            _hasQuery = true;
                            _queryPosition = int.Parse(r.Value);
                        }
                        else if(property == "queryText")
                        {
                            // Reuses a query with exactly the same text. Example: a first
                            // parameter with text q and position 1 creates item 0 and writes its
                            // ID into slot 0. A second parameter with text q and position 2 finds
                            // item 0 and writes its ID into slot 1.
                            _queryIndex = -1;

                            for(int z = 0; z < querys.Count; z++)
                            {
                                if(querys[z].QueryBuffer == r.Value)
                                {
                                    _queryIndex = z;
                                    break;
                                }
                            }

                            if(_queryIndex == -1)
                            {
                                _queryIndex = querys.Count;
                                
                                querys.Add(new BirtQueryStorageItem(r.Value));
                            }

                            // The position is 1-based; a position above the number of ?n?
                            // placeholders in the text throws IndexOutOfRangeException.
                            querys[_queryIndex].AttachParameter(_queryPosition, ID);
                        }

                        break;

                    case XmlNodeType.EndElement:

                        if(r.Depth == depth)
                            return;

                        break;
                }
            }
        }

        /// <summary>
        /// Called on a list-property start element and replaces any earlier list. Each structure
        /// element starts a new entry, value and label properties fill it, and the entry is added
        /// at &lt;/structure&gt;. Returns at the list-property's end tag.
        /// </summary>
        private void DecodeSelectionList(XmlTextReader r)
        {
            _listValues = new List<ListValue>();

            int depth = r.Depth;
            ListValue value = new ListValue();
            string property = "";

            while(r.Read())
            {
                switch(r.NodeType)
                {
                    case XmlNodeType.Element:

                        property = "";

                        if(r.Name == "structure")
                        {
                            value = new ListValue();
                        }
                        else if(r.Name == "property")
                        {
                            property = r["name"];
                        }

                        break;

                    case XmlNodeType.EndElement:

                        if(r.Name == "structure")
                        {
                            // Adds a copy of the finished entry. An entry with no label element
                            // keeps a null Label.
                            _listValues.Add(value);
                        }

                        if(r.Depth == depth)
                            return;

                        break;

                    case XmlNodeType.Text:

                        if(property == "value")
                        {
                            value.Value = r.Value;
                        }
                        else if(property == "label")
                        {
                            value.Label = r.Value;
                        }

                        break;
                }
            }
        }

        /// <summary>
        /// Exact, case-sensitive match; unknown text falls back to TextBox.
        /// </summary>
        public static ControlTypes ToControlType(string controlType)
        {
            if(controlType == "text-box")
            {
                return ControlTypes.TextBox;
            }
            else if(controlType == "list-box")
            {
                return ControlTypes.ListBox;
            }
            else if(controlType == "combo-box")
            {
                return ControlTypes.ComboBox;
            }
            else if(controlType == "radio-button")
            {
                return ControlTypes.RadioButton;
            }

            return ControlTypes.TextBox;
        }

        /// <summary>
        /// Exact, case-sensitive match; unknown text falls back to String.
        /// </summary>
        public static DataTypes ToDataType(string dataType)
        {
            if(dataType == "string")
            {
                return DataTypes.String;
            }
            else if(dataType == "boolean")
            {
                return DataTypes.Boolean;
            }
            else if(dataType == "datetime")
            {
                return DataTypes.DateTime;
            }
            else if(dataType == "decimal")
            {
                return DataTypes.Decimal;
            }
            else if(dataType == "float")
            {
                return DataTypes.Float;
            }
            else if(dataType == "integer")
            {
                return DataTypes.Integer;
            }

            return DataTypes.String;
        }

        /// <summary>
        /// Exact, case-sensitive match; unknown text falls back to Static.
        /// </summary>
        public static ValueTypes ToValueType(string valueType)
        {
            if(valueType == "static")
            {
                return ValueTypes.Static;
            }
            else if(valueType == "dynamic")
            {
                return ValueTypes.Dynamic;
            }

            return ValueTypes.Static;
        }

        public bool AllowNull
        {
            get
            {
                return _allowNull;
            }
        }
        public string ValueExpression
        {
            get
            {
                return _valueExpression;
            }
        }
        public string PromptText
        {
            get
            {
                return _promptText;
            }
        }
        public string DataSetName
        {
            get
            {
                return _dataSetName;
            }
        }
        public bool MustMatch
        {
            get
            {
                return _mustMatch;
            }
        }
        /// <summary>
        /// Labels in list order; an entry without a label gives null.
        /// </summary>
        public string[] ToLabels()
        {
            string[] a = new string[_listValues.Count];

            for(int z = 0; z < _listValues.Count; z++)
            {
                a[z] = _listValues[z].Label;
            }

            return a;
        }
        public List<ListValue> Values
        {
            get
            {
                return _listValues;
            }
        }
        public ControlTypes ControlType
        {
            get
            {
                return _controlType;
            }
        }
        public DataTypes DataType
        {
            get
            {
                return _dataType;
            }
        }
        public string DefaultValue
        {
            get
            {
                return _defaultValue;
            }
        }
        public ValueTypes ValueType
        {
            get
            {
                return _valueType;
            }
        }
        public bool AllowBlank
        {
            get
            {
                return _allowBlank;
            }
        }
        public bool IsHidden
        {
            get
            {
                return _hidden;
            }
        }
        public bool ConcealValue
        {
            get
            {
                return _concealValue;
            }
        }
        public bool HasQuery
        {
            get
            {
                return _hasQuery;
            }
            internal set
            {
                _hasQuery = value;
            }
        }
        public int QueryPosition
        {
            get
            {
                return _queryPosition;
            }
        }
        public int QueryIndex
        {
            get
            {
                return _queryIndex;
            }
        }

        /// <summary>
        /// A scalar matches only its own ID.
        /// </summary>
        public override BirtParameterBase Find(int ID)
        {
            if(this.ID == ID)
            {
                return this;
            }
            else
            {
                throw new Exception("Not Found");
            }
        }

        /// <summary>
        /// Payload order: three enum bytes, five flags, four strings, HasQuery, then position and
        /// query index only when HasQuery is true, then an Int32 list count and label/value pairs.
        /// A null label or value is written as an empty string and reads back as empty.
        /// </summary>
        public override void ParameterToBinaryWriter(BinaryWriter bw)
        {
            bw.Write((byte)_valueType);
            bw.Write((byte)_dataType);
            bw.Write((byte)_controlType);

            bw.Write(_mustMatch);
            bw.Write(_allowNull);
            bw.Write(_allowBlank);
            bw.Write(_hidden);
            bw.Write(_concealValue);

            bw.Write(_defaultValue);
            bw.Write(_promptText);
            bw.Write(_dataSetName);
            bw.Write(_valueExpression);

            bw.Write(_hasQuery);

            if(_hasQuery)
            {
                bw.Write(_queryPosition);
                bw.Write(_queryIndex);
            }

            bw.Write(_listValues.Count);

            for(int z = 0; z < _listValues.Count; z++)
            {
                bw.Write(_listValues[z].Label ?? "");
                bw.Write(_listValues[z].Value ?? "");
            }
        }
        public override void ParameterFromBinaryReader(BinaryReader br)
        {
            _valueType = (ValueTypes)br.ReadByte();
            _dataType = (DataTypes)br.ReadByte();
            _controlType = (ControlTypes)br.ReadByte();

            _mustMatch = br.ReadBoolean();
            _allowNull = br.ReadBoolean();
            _allowBlank = br.ReadBoolean();
            _hidden = br.ReadBoolean();
            _concealValue = br.ReadBoolean();

            _defaultValue = br.ReadString();
            _promptText = br.ReadString();
            _dataSetName = br.ReadString();
            _valueExpression = br.ReadString();

            _hasQuery = br.ReadBoolean();

            // Without a query the two Int32 values are not stored, so the fields keep 0.
            if(_hasQuery)
            {
                _queryPosition = br.ReadInt32();
                _queryIndex = br.ReadInt32();
            }
                
            _listValues = new List<ListValue>();

            string t;
            int c = br.ReadInt32();
            for(int z = 0; z < c; z++)
            {
                // The label is read into t first, and the value is read next as the constructor's
                // first argument, matching the label-then-value order that is written.
                t = br.ReadString();
                _listValues.Add(new ListValue(br.ReadString(), t));
            }
        }
    }
}
