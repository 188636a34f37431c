/*
 * Models the pieces of a parsed formula as records that keep their offset and text from the source
 * string, sort by that offset, and render two strings each: a localized value for display and a
 * persistent value for storage. The abstract base supplies the offset ordering and returns the raw
 * text for both values. Text records wrap the text in double quotes. Object records prefer a
 * context object, or else a stored ID, over the raw text. Identifier records carry a type chosen
 * by the caller, and delimiter records have empty text and report IsDelimiter.
 */
namespace Torvodex.onVision.Application
{
  using System;
  using Torvodex.Reporting.Common;
  using Torvodex.Reporting.DatabaseObjectModel;

  /// <summary>
  /// Base class for formula records.
  /// </summary>
  abstract class FormulaRecord: IComparable<FormulaRecord>
  {
    /// <summary>
    /// The offset is the only sort key used by CompareTo.
    /// </summary>
    private Int32 _originalOffset;
    private String _originalText;
    public abstract FormulaRecordType Type { get; }

    public FormulaRecord(Int32 originalOffset, String originalText)
    {
      _originalOffset = originalOffset;
      _originalText = originalText;
    }

    public virtual Boolean IsDelimiter { get { return false; } }        
    public virtual String LocalizedValue { get { return _originalText; } }
    public virtual String PersistentValue { get { return _originalText; } }

    /// <summary>
    /// Records with the same offset compare as equal; a null other throws a NullReferenceException
    /// when its field is read.
    /// </summary>
    public Int32 CompareTo(FormulaRecord other)
    {
      return _originalOffset.CompareTo(other._originalOffset);
    }
  }

  /// <summary>
  /// Represents a text formula record.
  /// </summary>
  class TextFormulaRecord : FormulaRecord
  {
    public TextFormulaRecord(Int32 originalOffset, String originalText)
      : base(originalOffset, originalText)
    {
    }

    public override FormulaRecordType Type { get { return FormulaRecordType.Text; } }
    /// <summary>
    /// Both values quote the raw text, so abc becomes "abc"; derived records that call base get the
    /// raw text unquoted from the base class.
    /// </summary>
    public override String LocalizedValue { get { return String.Format("\"{0}\"", base.LocalizedValue); } }
    public override String PersistentValue { get { return String.Format("\"{0}\"", base.PersistentValue); } }
  }

  /// <summary>
  /// Represents a formula record that depends on object.
  /// </summary>
  class ObjectFormulaRecord : FormulaRecord
  {
    private Torvodex.Reporting.Common.IContextObject _contextObject;
    private Torvodex.Reporting.Common.ContextObjectID _idObject;
    public ObjectFormulaRecord(Int32 originalOffset, String originalText, Torvodex.Reporting.Common.IContextObject contextObject, Torvodex.Reporting.Common.ContextObjectID idObject)
      : base(originalOffset, originalText)
    {
      _contextObject = contextObject;
      // The ID is kept only when no context object is given; with an object, ID and both values
      // are read from the object instead.
      if (contextObject == null)
        _idObject = idObject;
    }

    public override FormulaRecordType Type { get { return FormulaRecordType.Object; } }
    public override String LocalizedValue
    {
      get
      {
        // Fallback order: the object's ContextName, then the stored ID's string, then the raw
        // text. PersistentValue follows the same order but uses the object's ID instead of its
        // name.
        if (_contextObject != null)
          return _contextObject.ContextName;
        else if (_idObject != null)
          return _idObject.ToString();
        return base.LocalizedValue;
      }
    }

    public override String PersistentValue
    {
      get
      {
        if (_contextObject != null)
          return _contextObject.ID.ToString();
        else if (_idObject != null)
          return _idObject.ToString();
        return base.PersistentValue;
      }
    }

    public ContextObjectID ID
    {
      get
      {
        if (_contextObject != null)
          return _contextObject.ID;
        return _idObject;
      }
      // Assignments are ignored while a context object is present, because the getter reads the ID
      // from that object.
      set
      {
        if (_contextObject == null)
          _idObject = value;
      }
    }

    public IContextObject Object { get { return _contextObject; } }
    
  }

  /// <summary>
  /// Represents an identifier record such as a function name.
  /// </summary>
  class IdentifierFormulaRecord : FormulaRecord
  {
    FormulaRecordType _type;
    public IdentifierFormulaRecord(FormulaRecordType type, Int32 originalOffset, String originalText)
      : base(originalOffset, originalText)
    {
      _type = type;
    }

    /// <summary>
    /// The type comes from the caller, so one class serves every identifier kind.
    /// </summary>
    public override FormulaRecordType Type { get { return _type; } }
  }

  /// <summary>
  /// Represents a delimiter in a formula - brackets etc.
  /// </summary>
  class DelimiterFormulaRecord : FormulaRecord
  {
    private FormulaRecordType _type;
    /// <summary>
    /// Empty text makes both the localized and the persistent value empty strings.
    /// </summary>
    public DelimiterFormulaRecord(FormulaRecordType type, Int32 originalOffset)
      : base(originalOffset, String.Empty)
    {
      _type = type;
    }

    public override FormulaRecordType Type { get { return _type; } }

    public override Boolean IsDelimiter { get { return true; } }
  }


}
