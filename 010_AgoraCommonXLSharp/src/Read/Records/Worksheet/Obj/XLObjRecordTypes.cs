namespace Agora.Common.XLSharp.Read.Records.Worksheet.Obj {
  /// <summary>
  /// Bit masks over one flags word: Reserved1 14 covers bits 1 to 3, and Reservied2 8160 covers
  /// bits 5 to 12.
  /// </summary>
  public enum XLCommonObjectDataFlags 
  {
    Locked = 1,
    Reserved1 = 14,
    Print = 16,
    /// <summary>
    /// Reservied2 is named as it stands; renaming it changes the public name.
    /// </summary>
    Reservied2 = 8160,
    AutoFill = 8192,
    AutoLine = 16384,
    Reserved3 = 32768,
  }


  /// <summary>
  /// Sub-record type ids; End is 0 and every value up to 21 is named.
  /// </summary>
  public enum XLObjRecordTypes
  {
    End =              0, //End
    Res1 =             1, //Reserved
    Res2 =             2, //Reserved
    Res3 =             3, //Reserved
    Macro =            4, //Macro
    CommandButton =    5, //Command button     
    GroupMarker =      6, //Group Marker / 97
    ClipboardMarker =  7, //Clipboard Format
    PictureOptions =   8, //Picture Options
    PictureMacro =     9, //Pictuer macro.
    CheckBoxLink =     10, //checkbox link
    RadioButton =      11, //Radio button    
    ScrollBar =        12, //Scroll Bar
    NoteStructure =    13, //Note Strucutre
    ScrollBarMacro =   14, //scrollbar Macro
    GroupBoxData =     15, //Group Box Data Record
    EditControlData =  16, //edit control data record
    RadioButtonData =  17, //Radio Button Data
    CheckBoxData =     18, //Checkbox data
    ListBoxData =      19, //listbox data
    CheckBoxMacro =    20, //checkbox macro
    CommonObjectData = 21 //common object data
  }
}
