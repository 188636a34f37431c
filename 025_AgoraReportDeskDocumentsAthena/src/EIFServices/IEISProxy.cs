namespace Agora.ReportDesk.Documents.Athena.EIFServices
{

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.vendorsite.example/Agora.WS/Alrivik")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class csDtoQueryLookupSQLGroupingItem
    {

        private int groupIDField;

        private string codePathField;

        private bool isRangeField;

        private bool isManditoryField;

        private LS_ALCHEMY_FIELD_VARTYPE dataTypeField;

        private LS_ALCHEMY_QUERY_MODE queryModeField;

        private bool isSuperFieldField;

        private bool isToValueField;

        private string[] filterValueField;

        private string[] tagField;

        private bool errorOccuredField;

        private string errorMessageField;

        public int GroupID
        {
            get
            {
                return this.groupIDField;
            }
            set
            {
                this.groupIDField = value;
            }
        }

        public string CodePath
        {
            get
            {
                return this.codePathField;
            }
            set
            {
                this.codePathField = value;
            }
        }

        public bool IsRange
        {
            get
            {
                return this.isRangeField;
            }
            set
            {
                this.isRangeField = value;
            }
        }

        public bool IsManditory
        {
            get
            {
                return this.isManditoryField;
            }
            set
            {
                this.isManditoryField = value;
            }
        }

        public LS_ALCHEMY_FIELD_VARTYPE DataType
        {
            get
            {
                return this.dataTypeField;
            }
            set
            {
                this.dataTypeField = value;
            }
        }

        public LS_ALCHEMY_QUERY_MODE QueryMode
        {
            get
            {
                return this.queryModeField;
            }
            set
            {
                this.queryModeField = value;
            }
        }

        public bool IsSuperField
        {
            get
            {
                return this.isSuperFieldField;
            }
            set
            {
                this.isSuperFieldField = value;
            }
        }

        public bool IsToValue
        {
            get
            {
                return this.isToValueField;
            }
            set
            {
                this.isToValueField = value;
            }
        }

        public string[] FilterValue
        {
            get
            {
                return this.filterValueField;
            }
            set
            {
                this.filterValueField = value;
            }
        }

        public string[] Tag
        {
            get
            {
                return this.tagField;
            }
            set
            {
                this.tagField = value;
            }
        }

        public bool ErrorOccured
        {
            get
            {
                return this.errorOccuredField;
            }
            set
            {
                this.errorOccuredField = value;
            }
        }

        public string ErrorMessage
        {
            get
            {
                return this.errorMessageField;
            }
            set
            {
                this.errorMessageField = value;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.vendorsite.example/Agora.WS/Alrivik")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class csDtoQueryLookupSQLGroupingList
    {

        private bool errorsDetectedField;

        private int numberOfGroupsField;

        private csDtoQueryLookupSQLGroupingItem[] itemField;

        public bool ErrorsDetected
        {
            get
            {
                return this.errorsDetectedField;
            }
            set
            {
                this.errorsDetectedField = value;
            }
        }

        public int NumberOfGroups
        {
            get
            {
                return this.numberOfGroupsField;
            }
            set
            {
                this.numberOfGroupsField = value;
            }
        }

        public csDtoQueryLookupSQLGroupingItem[] Item
        {
            get
            {
                return this.itemField;
            }
            set
            {
                this.itemField = value;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.vendorsite.example/Agora.WS/Alrivik")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class csDtoQuerySqlItem
    {

        private string sQLstatementField;

        public string SQLstatement
        {
            get
            {
                return this.sQLstatementField;
            }
            set
            {
                this.sQLstatementField = value;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.vendorsite.example/Agora.WS/Alrivik")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class csDtoQuerySqlList
    {

        private bool abortOnErrorsField;

        private csDtoQuerySqlItem[] itemField;

        public bool AbortOnErrors
        {
            get
            {
                return this.abortOnErrorsField;
            }
            set
            {
                this.abortOnErrorsField = value;
            }
        }

        public csDtoQuerySqlItem[] Item
        {
            get
            {
                return this.itemField;
            }
            set
            {
                this.itemField = value;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.vendorsite.example/Agora.WS/Alrivik")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class csDtoRecordSetList
    {

        private bool errorsDetectedField;

        private csDtoRecordSet[] itemField;

        private csDtoQueryFeedBackList[] feedbackField;

        public bool ErrorsDetected
        {
            get
            {
                return this.errorsDetectedField;
            }
            set
            {
                this.errorsDetectedField = value;
            }
        }

        public csDtoRecordSet[] Item
        {
            get
            {
                return this.itemField;
            }
            set
            {
                this.itemField = value;
            }
        }

        public csDtoQueryFeedBackList[] Feedback
        {
            get
            {
                return this.feedbackField;
            }
            set
            {
                this.feedbackField = value;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.vendorsite.example/Agora.WS/Alrivik")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class csDtoRecordSet
    {

        private string productCodeField;

        private LS_ALCHEMY_QUERY_MODE queryModeField;

        private short columnCountField;

        private csDtoRecordSetColumnList columnsField;

        private csDtoRecordSetPage pageField;

        private csDtoRecordDebug debugField;

        private csDtoRecordSetItem[] itemField;

        public string ProductCode
        {
            get
            {
                return this.productCodeField;
            }
            set
            {
                this.productCodeField = value;
            }
        }

        public LS_ALCHEMY_QUERY_MODE QueryMode
        {
            get
            {
                return this.queryModeField;
            }
            set
            {
                this.queryModeField = value;
            }
        }

        public short ColumnCount
        {
            get
            {
                return this.columnCountField;
            }
            set
            {
                this.columnCountField = value;
            }
        }

        public csDtoRecordSetColumnList Columns
        {
            get
            {
                return this.columnsField;
            }
            set
            {
                this.columnsField = value;
            }
        }

        public csDtoRecordSetPage Page
        {
            get
            {
                return this.pageField;
            }
            set
            {
                this.pageField = value;
            }
        }

        public csDtoRecordDebug Debug
        {
            get
            {
                return this.debugField;
            }
            set
            {
                this.debugField = value;
            }
        }

        public csDtoRecordSetItem[] Item
        {
            get
            {
                return this.itemField;
            }
            set
            {
                this.itemField = value;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.vendorsite.example/Agora.WS/Alrivik")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class csDtoRecordSetColumnList
    {

        private csDtoRecordSetColumnItem[] itemField;

        public csDtoRecordSetColumnItem[] Item
        {
            get
            {
                return this.itemField;
            }
            set
            {
                this.itemField = value;
            }
        }
    }
}
