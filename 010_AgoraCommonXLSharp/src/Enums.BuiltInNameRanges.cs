namespace Agora.Common.XLSharp {
    public enum BuiltInNameRanges {
        Consolidate_Area, // 0x00
        Auto_Open, // 0x01
        Auto_Close, // 0x02
        Extract, // 0x03
        Database, // 0x04
        Criteria, // 0x05
        Print_Area, // 0x06
        Print_Titles, // 0x07
        Recorder, // 0x08
        Data_Form, // 0x09
        Auto_Activate, // 0x0A
        Auto_Deactivate, // 0x0B
        Sheet_Title, // 0x0c
        /// <summary>
        /// Unlike the entries above, this one is identified by its name rather than by a numeric
        /// code.
        /// </summary>
        _FilterDatabase, // "_FilterDatabase"
        /// <summary>
        /// Covers any name that is not one of the built-in names above.
        /// </summary>
        UserDefined,
    }
}
