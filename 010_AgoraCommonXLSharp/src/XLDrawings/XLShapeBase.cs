/*
 * Lazily decodes a worksheet drawing shape by joining its BIFF OBJ record with the worksheet's
 * Escher drawing tree. Every public getter except Type runs Initalize first, once: it reads the
 * common object data for the shape number, type and misc flags, then uses the first Dg record to
 * build the full shape ID and find the matching Sp record. Options and anchor come from that
 * record's parent container, then the subclass finishes through InitalizeShape. Failed lookups or
 * exceptions mark the shape invalid instead of throwing.
 */
using System;
using Agora.Common.XLSharp.Read.Records.Worksheet.Obj;
using Agora.Common.XLSharp.Read.Records.Escher;
using Agora.Common.XLSharp.Read.Records.Escher.Local;
using Agora.Common.XLSharp.Read.Records.Worksheet;

namespace Agora.Common.XLSharp.XLDrawings
{
  public abstract class XLShapeBase
  {
    private XLShapeTypes _type;
    private int _shapeID;
    private bool _initalized;
    private XLWorksheet _worksheet;
    private BiffObjRecord _objRecord;
    private int _escherShapeID;
    private XLShapeProperties _properties;
    private XLCommonObjectDataTypes _shapeType;
    /// <summary>
    /// Set by InvalidateShape and never cleared.
    /// </summary>
    private bool _isInvalid;

    private int _x;
    private int _y;
    private int _width;
    private int _height;

    /// <summary>
    /// Called once at the end of Initalize, after the base fields are decoded and ObjectRecord has
    /// been set to null, so an override cannot read the OBJ record.
    /// </summary>
    abstract internal void InitalizeShape();

    /// <summary>
    /// Only stores its arguments; nothing is parsed until a getter triggers Initalize.
    /// </summary>
    internal XLShapeBase(XLShapeTypes type, XLWorksheet worksheet, BiffObjRecord objRecord)
    {
      _type = type;
      _worksheet = worksheet;
      _objRecord = objRecord;
    }

    public int X
    {
      get
      {
        Initalize();
        return _x;
      }
    }

    public int Y
    {
      get
      {
        Initalize();
        return _y;
      }
    }

    public int Width
    {
      get
      {
        Initalize();
        return _width;
      }
    }

    public int Height
    {
      get
      {
        Initalize();
        return _height;
      }
    }

    internal void InvalidateShape()
    {
      _isInvalid = true;
    }

    public bool IsInvalidShape
    {
      get
      {
        Initalize();
        return _isInvalid;
      }
    }

    internal XLWorksheet Worksheet
    {
      get { return _worksheet; }
    }

    internal BiffObjRecord ObjectRecord
    {
      get { return _objRecord; }
    }

    public XLShapeProperties Properties
    {
      get
      {
        Initalize();
        return _properties;
      }
    }

    internal bool Initalized
    {
      get { return _initalized; }
    }

    public int EscherShapeID
    {
      get
      {
        Initalize();
        return _escherShapeID;
      }
    }

    public XLCommonObjectDataTypes ShapeType
    {
      get
      {
        Initalize();
        return _shapeType;
      }
    }

    /// <summary>
    /// The _initalized flag is set only after InitalizeShape returns.
    /// </summary>
    internal void Initalize()
    {
      if (_initalized) return;

      try
      {
        // Created before any parsing, so Properties is non-null even when decoding fails.
        _properties = new XLShapeProperties();

        int i;
        for (i = 0; i < _objRecord.Count; i++)
        {
          XLObjRecordTypes t = _objRecord[i].Type;
          switch (t)
          {
            case XLObjRecordTypes.CommonObjectData:
              _escherShapeID = ((ObjCommonObjectDataRecord)_objRecord[i]).ObjectID;
              _shapeType = ((ObjCommonObjectDataRecord)_objRecord[i]).CommonObjectType;
              // IsLocked comes from bit 0 and IsAutoFill from bit 13 of ObjectFlags; if several
              // CommonObjectData subrecords exist, the last one wins.
              _properties.Misc.IsLocked = (((ObjCommonObjectDataRecord)_objRecord[i]).ObjectFlags & 0x1) == 0x1;
              _properties.Misc.IsPrintable = ((((ObjCommonObjectDataRecord)_objRecord[i]).ObjectFlags >> 4) & 0x7) == 0x1;
              _properties.Misc.IsAutoFill = ((((ObjCommonObjectDataRecord)_objRecord[i]).ObjectFlags >> 13) & 0x1) == 0x1;
              _properties.Misc.IsAutoLine = ((((ObjCommonObjectDataRecord)_objRecord[i]).ObjectFlags >> 14) & 0x7) == 0x1;
              break;
            default:
              break;
          }
        }

        EscherDGRecord g = FindEscherDrawingGroupRecord(_worksheet.LocalEscherData);
        if (g == null)
          InvalidateShape();
        else
        {
          // Keeps the multiple-of-1024 part of LastShapeID and adds the OBJ number: LastShapeID
          // 2050 with object ID 5 gives 2048 + 5 = 2053.
          int shapeID = (g.LastShapeID / 1024) * 1024 + _escherShapeID;

          EscherBaseRecord shapeRec = FindEscherShapeRecord(_worksheet.LocalEscherData, shapeID);
          if (shapeRec != null)
          {
            // Options and anchor are searched among the direct children of the Sp record's parent,
            // not in the Sp record itself.
            EscherBaseRecord grp = shapeRec.Parent;

            DecodeOptions(FindEscherOptions(grp));
            DecodeAnchor(FindAnchorInfo(grp));
          }
          else
            InvalidateShape();
        }
      }
      catch (Exception e)
      {
        // The error is only printed; the shape becomes invalid and initialization still completes.
        Console.WriteLine("Error decoding shape : " + e.Message);
        InvalidateShape();
      }

      // From here on ObjectRecord returns null, including inside InitalizeShape.
      _objRecord = null;


      InitalizeShape();

      _initalized = true;
    }

    private void DecodeOptions(EscherOptRecord options)
    {
      if (options == null) return;

      XLShapePropertiesFactory.ReadProperties(options, _properties);
    }

    private void DecodeAnchor(EscherBaseRecord anchor)
    {
      if (anchor == null)
      {
        InvalidateShape();
        return;
      }

      // Child anchor coordinates are used as stored, while client anchor coordinates go through
      // the worksheet; a plain Anchor sets nothing, so its size stays zero and is invalidated
      // below. Example: X1 10 and X2 60 give X 10 and Width 50.
      switch (anchor.Type)
      {
        case XLEscherRecordTypes.ChildAnchor:
          _x = (int)((EscherChildAnchorRecord)anchor).AnchorLocation.X1;
          _y = (int)((EscherChildAnchorRecord)anchor).AnchorLocation.Y1;
          _width = (int)((EscherChildAnchorRecord)anchor).AnchorLocation.X2 - _x;
          _height = (int)((EscherChildAnchorRecord)anchor).AnchorLocation.Y2 - _y;
          break;
        case XLEscherRecordTypes.ClientAnchor:
          _x = _worksheet.GetLocationXFromAnchor(((EscherClientAnchorRecord)anchor).AnchorLocation.X1);
          _y = _worksheet.GetLocationYFromAnchor(((EscherClientAnchorRecord)anchor).AnchorLocation.Y1);
          _width = _worksheet.GetLocationXFromAnchor(((EscherClientAnchorRecord)anchor).AnchorLocation.X2) - _x;
          _height = _worksheet.GetLocationYFromAnchor(((EscherClientAnchorRecord)anchor).AnchorLocation.Y2) - _y;
          break;
        case XLEscherRecordTypes.Anchor:
          break;
      }

      // The decoded values are kept even when the shape is invalidated.
      if (_width <= 0 || _height <= 0)
        InvalidateShape();
    }

    private EscherBaseRecord FindAnchorInfo(EscherBaseRecord group)
    {
      // Returns the first child of any anchor type in child order, with no preference among the
      // types.
      for (int i = 0; i < group.Count; i++)
      {
        if (group[i].Type == XLEscherRecordTypes.ChildAnchor) return group[i];
        if (group[i].Type == XLEscherRecordTypes.ClientAnchor) return group[i];
        if (group[i].Type == XLEscherRecordTypes.Anchor) return group[i];
      }
      return null;
    }

    private EscherOptRecord FindEscherOptions(EscherBaseRecord group)
    {
      for (int i = 0; i < group.Count; i++)
        if (group[i].Type == XLEscherRecordTypes.OPT) return (EscherOptRecord)group[i];
      return null;
    }

    /// <summary>
    /// Pre-order depth-first search, so a record is checked before its children;
    /// FindEscherShapeRecord below searches the same way.
    /// </summary>
    private EscherDGRecord FindEscherDrawingGroupRecord(EscherBaseRecord eRec)
    {
      if (eRec.Type == XLEscherRecordTypes.Dg)
        return (EscherDGRecord)eRec;
      else
      {
        EscherDGRecord ret = null;
        for (int i = 0; i < eRec.Count; i++)
        {
          ret = FindEscherDrawingGroupRecord(eRec[i]);
          if (ret != null) return ret;
        }
      }
      return null;
    }

    private EscherBaseRecord FindEscherShapeRecord(EscherBaseRecord eRec, int id)
    {
      if (eRec.Type == XLEscherRecordTypes.Sp && ((EscherSpRecord)eRec).ShapeID == id)
        return eRec;
      else
      {
        EscherBaseRecord ret = null;
        for (int i = 0; i < eRec.Count; i++)
        {
          ret = FindEscherShapeRecord(eRec[i], id);
          if (ret != null) return ret;
        }
      }
      return null;
    }

    internal int ShapeID
    {
      get
      {
        Initalize();
        return _shapeID;
      }
    }

    public XLShapeTypes Type
    {
      get { return _type; }
    }
  }
}
