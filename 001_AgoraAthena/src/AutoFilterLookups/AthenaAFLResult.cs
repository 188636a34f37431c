/*
 * Base class for all auto-filter lookup results. Each subclass fixes the category through the
 * constructor. AthenaAFLFactory fills the other properties after decoding, using setters that are
 * internal apart from ProductCode and TableCode.
 */
using Agora.Engine;

namespace Agora.Athena.AutoFilterLookups
{
    public abstract class AthenaAFLResult
    {
        private csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE _dataType;
        private csDtoLookup.LS_LOOKUP_CATEGORY _category;
        private csDtoLookup.LS_LOOKUP_SELECT_MODE _selectionMode;
        private string _lookupCodePath;
        private string _title;
        private string _currentValueFrom;
        private string _currentValueTo;
        private string _currentReferenceFrom;
        private string _currentReferenceTo;
        private string _productCode;
        private string _tableCode;
        private bool _isManditory;
        private bool _isSuperField;

        /// <summary>
        /// The category is set only here and cannot change afterwards.
        /// </summary>
        protected AthenaAFLResult(csDtoLookup.LS_LOOKUP_CATEGORY category) 
        { 
            _category = category; 
        }

        public string ProductCode { get { return(_productCode); } set { _productCode = value; } }

        public string TableCode { get { return(_tableCode); } set { _tableCode = value; } }

        /// <summary>
        /// CurrentValueFrom and CurrentValueTo hold the grouping's filter values 0 and 1, the two
        /// sides the driver value is compared against.
        /// </summary>
        public string CurrentValueTo { get { return (_currentValueTo); } internal set { _currentValueTo = value; } }

        public string CurrentValueFrom { get { return (_currentValueFrom); } internal set { _currentValueFrom = value; } }

        /// <summary>
        /// The two references come from the grouping's tags. When they are equal, or To is empty,
        /// the factory makes a non-superfield lookup single-select.
        /// </summary>
        public string CurrentReferenceTo { get { return(_currentReferenceTo); } internal set { _currentReferenceTo = value; } }

        public string CurrentReferenceFrom { get { return(_currentReferenceFrom); } internal set { _currentReferenceFrom = value; } }

        public csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE DataType { get { return (_dataType); } internal set { _dataType = value; } }

        public csDtoLookup.LS_LOOKUP_CATEGORY Category { get { return (_category); } }
        
        /// <summary>
        /// Single-select for superfields and single-reference filters; otherwise taken from the
        /// engine's lookup.
        /// </summary>
        public csDtoLookup.LS_LOOKUP_SELECT_MODE SelectionMode { get { return (_selectionMode); } internal set { _selectionMode = value; } }
        
        public string Title { get { return (_title); } internal set { _title = value; } }

        public string LookupCodePath { get { return (_lookupCodePath); } internal set { _lookupCodePath = value; } }

        public bool IsSuperField { get { return (_isSuperField); } internal set { _isSuperField = value; } }

        public bool IsManditory { get { return (_isManditory); } internal set { _isManditory = value; } }
    }
}
