' Exposes file-attribute operations (check-out, check-in, undo and status for a node, attribute
' values per node, and the attribute definitions of a category) as a public class whose members
' each hand their arguments straight to the matching TreeAttr method on the stored csEngineBase
' and return its result unchanged. Initialize must run before any other member, because every call
' goes through the EngineBase field set there. Node-level members take a Category and NodeID, and
' definition-level members take a Category and AttrID. All parameters are ByRef, so a value the
' engine writes back reaches the caller's variable.
Option Strict Off
Option Explicit On
Imports Agora.Engine.csEngineConstants
<System.Runtime.InteropServices.ProgId("RenverexFileAttribute_NET.csFileAttribute")> Public Class csFileAttribute
    Private EngineBase As csEngineBase
    ''' <summary>
    ''' Stores the engine reference that every other member delegates to; until this runs the field
    ''' is Nothing and any call fails with a null reference.
    ''' </summary>
    Friend Sub Initialize(ByRef pEngineBase As csEngineBase)
        EngineBase = pEngineBase
    End Sub
    Public Function CheckOutFile(ByRef Category As Int32, ByRef NodeID As Int32) As LS_FILE_CHECKOUT
        Return EngineBase.TreeAttrCheckOutFile(Category, NodeID)
    End Function

    Public Function CheckInFile(ByRef Category As Int32, ByRef NodeID As Int32) As LS_FILE_CHECKOUT
        Return EngineBase.TreeAttrCheckInFile(Category, NodeID)
    End Function

    Public Function UndoCheckOut(ByRef Category As Int32, ByRef NodeID As Int32) As LS_FILE_CHECKOUT
        Return EngineBase.TreeAttrUndoCheckOut(Category, NodeID)
    End Function

    Public Function CheckOutStatus(ByRef Category As Int32, ByRef NodeID As Int32) As LS_FILE_CHECKOUT
        Return EngineBase.TreeAttrCheckStatus(Category, NodeID)
    End Function

    ''' <summary>
    ''' With AttrID left at 0 the engine receives 0 as the attribute filter; the empty string is
    ''' always passed as its last argument.
    ''' </summary>
    Public Function FindValue(ByRef Category As Int32, ByRef NodeID As Int32, Optional ByRef AttrID As Int32 = 0) As LS_FILE_TREE_NODE_ATTRIBUTE_VALUE_STRUCT
        Return EngineBase.TreeAttrValuesFindForNode(Category, NodeID, AttrID, "")
    End Function

    ''' <summary>
    ''' Same lookup as FindValue but over an array of node IDs, returning a single combined result
    ''' structure.
    ''' </summary>
    Public Function FindValuesForNodes(ByRef Category As Int32, ByRef NodeID() As Int32, Optional ByRef AttrID As Int32 = 0) As LS_FILE_TREE_NODE_ATTRIBUTE_VALUE_STRUCT
        Return EngineBase.TreeAttrValuesFindForNodes(Category, NodeID, AttrID, "")
    End Function

    Public Function FindValuesFiltered(ByRef pAttributeFilter As LS_FILE_ATTRIBUTE_FILTER_STRUCT) As LS_FILE_TREE_NODE_ATTRIBUTE_VALUE_STRUCT
        Return EngineBase.TreeAttrValuesFindFiltered(pAttributeFilter)
    End Function

    ''' <summary>
    ''' Goes through TreeAttrValueUpdate exactly as UpdateValue does, so inserting and updating a
    ''' value are the same engine call.
    ''' </summary>
    Public Function InsertValue(ByRef Category As Int32, ByRef NodeID As Int32, ByRef AttrID As Int32, ByRef Value As Object) As Int32
        Return EngineBase.TreeAttrValueUpdate(Category, NodeID, AttrID, Value)
    End Function
    Public Function UpdateValue(ByRef Category As Int32, ByRef NodeID As Int32, ByRef AttrID As Int32, ByRef Value As Object) As Int32
        Return EngineBase.TreeAttrValueUpdate(Category, NodeID, AttrID, Value)
    End Function

    ''' <summary>
    ''' Takes no Category, unlike the other value members; with AttrID omitted, 0 is passed to the
    ''' engine.
    ''' </summary>
    Public Function DeleteValue(ByRef NodeID As Int32, Optional ByRef AttrID As Int32 = 0) As Int32
        Return EngineBase.TreeAttrValueDelete(NodeID, AttrID)
    End Function
    ''' <summary>
    ''' AttrID 0 and an empty Code are the defaults passed through when the caller supplies only a
    ''' Category.
    ''' </summary>
    Public Function Find(ByRef Category As Int32, Optional ByRef AttrID As Int32 = 0, Optional ByRef Code As String = "") As LS_FILE_TREE_NODE_ATTRIBUTE_STRUCTs
        Return EngineBase.TreeAttrFind(Category, AttrID, Code)
    End Function
    Public Function Delete(ByRef Category As Int32, ByRef AttrID As Int32) As Int32
        Return EngineBase.TreeAttrDelete(Category, AttrID)
    End Function
    Public Function Update(ByRef Category As Int32, ByRef AttrID As Int32, ByRef Code As String, ByRef AttributeType As LS_FILE_ATTRIBUTE_TYPE, ByRef Description As String, ByRef Other As String) As Int32
        Return EngineBase.TreeAttrUpdate(Category, AttrID, Code, AttributeType, Description, Other)
    End Function
    ''' <summary>
    ''' Insert has no AttrID parameter; the Int32 returned is whatever TreeAttrInsert reports.
    ''' </summary>
    Public Function Insert(ByRef Category As Int32, ByRef Code As String, ByRef AttributeType As LS_FILE_ATTRIBUTE_TYPE, ByRef Description As String, ByRef Other As String) As Int32
        Return EngineBase.TreeAttrInsert(Category, Code, AttributeType, Description, Other)
    End Function
End Class
