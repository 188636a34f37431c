#Region "Imports"
Imports Agora.Engine

#End Region

''' <summary>
''' Functionality for dealing with serdeced tree hierarchies
''' </summary>
''' <remarks>
''' Trees represent hierarchical relationships between nodes. Classification trees, cross reference and binding trees are the main ones. Others exist.
''' </remarks>
Public Class csTreeHierarchy
    ''' <summary>
    ''' Set once by Initialize. Every member reads the mode, the session ID and both clients
    ''' through it, so Initialize must run before any other call.
    ''' </summary>
    Private _Agora As csAgora

#Region "Initialize/Dispose"
    Friend Sub Initialize(ByRef pAgora As csAgora)
        _Agora = pAgora
    End Sub

#End Region

#Region "Data Transfer Object Methods"

#Region "Find"
    ''' <summary>
    ''' Returns the items that share ParentID within Category. Both branches return the engine
    ''' DTO type, so callers never see the web stub type. On any exception the error is shown
    ''' and Nothing is returned, so callers must test for Nothing.
    ''' </summary>
    Public Function FindSiblings(ByRef Category As Integer, ByRef ParentID As Integer) As csDtoTreeHierarchyList
        Dim oDtoTreeHierarchyList As csDtoTreeHierarchyList
        Dim varRet As Object
        Try

            'Find the tree items
            '********************
            If _Agora.System.WebServiceMode Then
                'Find the tree
                oDtoTreeHierarchyList = New csDtoTreeHierarchyList
                ' Remote calls carry the session ID set by SessionStart. With no active
                ' session this is an empty string.
                varRet = _Agora.WebService.TreeHierarchyFindSiblings(_Agora.System.SessionID, Category, ParentID)
                ' The service result arrives as the stub type. It is copied member by member
                ' into the engine DTO created above, so both modes hand back the same class.
                _Agora.Library.CloneObject(varRet, oDtoTreeHierarchyList)
                Return oDtoTreeHierarchyList
            Else
                'Find the tree
                oDtoTreeHierarchyList = _Agora.LocalClient.DTO.TreeHierarchy.FindSiblings(Category, ParentID)
                ' The local engine already returns the engine DTO, so no copy is made.
                Return oDtoTreeHierarchyList
            End If

        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as FindSiblings, but returns the direct children of ParentID. Nothing is
    ''' returned on failure.
    ''' </summary>
    Public Function FindChildren(ByRef Category As Integer, ByRef ParentID As Integer) As csDtoTreeHierarchyList
        Dim oDtoTreeHierarchyList As csDtoTreeHierarchyList
        Dim varRet As Object
        Try

            'Find the tree items
            '********************
            If _Agora.System.WebServiceMode Then
                'Find the tree
                oDtoTreeHierarchyList = New csDtoTreeHierarchyList
                varRet = _Agora.WebService.TreeHierarchyFindChildren(_Agora.System.SessionID, Category, ParentID)
                _Agora.Library.CloneObject(varRet, oDtoTreeHierarchyList)
                Return oDtoTreeHierarchyList
            Else
                'Find the tree
                oDtoTreeHierarchyList = _Agora.LocalClient.DTO.TreeHierarchy.FindChildren(Category, ParentID)
                Return oDtoTreeHierarchyList
            End If

        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the single item for NodeID within Category. Unlike the two list finders, the
    ''' arguments are ByVal.
    ''' </summary>
    Public Function Find(ByVal Category As Integer, ByVal NodeID As Integer) As csDtoTreeHierarchyItem
        Dim oDtoTreeHierarchyItem As csDtoTreeHierarchyItem
        Dim varRet As Object
        Try

            'Find the tree items
            '********************
            If _Agora.System.WebServiceMode Then
                'Find the tree
                oDtoTreeHierarchyItem = New csDtoTreeHierarchyItem
                varRet = _Agora.WebService.TreeHierarchyFind(_Agora.System.SessionID, Category, NodeID)
                _Agora.Library.CloneObject(varRet, oDtoTreeHierarchyItem)
                Return oDtoTreeHierarchyItem
            Else
                'Find the tree
                oDtoTreeHierarchyItem = _Agora.LocalClient.DTO.TreeHierarchy.Find(Category, NodeID)
                Return oDtoTreeHierarchyItem
            End If

        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            Return Nothing
        End Try
    End Function

#End Region

#Region "Delete"

    ''' <summary>
    ''' Deletes List and sub-items that are no longer in the hierarchy. List.Tag field is used internally to flag processing state.
    ''' </summary>
    ''' <param name="List"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' The Node that is represented by List.ParentID is <b>not</b> deleted.<br/>
    ''' </remarks>
    Public Function Delete(ByRef List As csDtoTreeHierarchyList) As Boolean

        ' This is the web stub class, a different type from the engine csDtoTreeHierarchyList
        ' of the same name, hence the full qualification.
        Dim oWSDtoTreeHierarchyList As Agora.WS.Stubs.Alrivik.csDtoTreeHierarchyList
        Try

            'Call local object
            '******************
            If _Agora.System.WebServiceMode = False Then
                ' The local engine gets the caller's own list, so any Tag flags it sets during
                ' processing stay visible on List.
                Return _Agora.LocalClient.DTO.TreeHierarchy.Delete(List)
            End If

            'Update the tree
            '****************
            oWSDtoTreeHierarchyList = New Agora.WS.Stubs.Alrivik.csDtoTreeHierarchyList
            ' In web mode the stub list is not copied back after the call, so Tag changes made
            ' by the service never reach List.
            _Agora.Library.CloneObject(List, oWSDtoTreeHierarchyList)
            Return _Agora.WebService.TreeHierarchyDelete(_Agora.System.SessionID, oWSDtoTreeHierarchyList)

        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Category is converted with CInt in both branches. A value that cannot convert throws,
    ''' which the Catch turns into False.
    ''' </summary>
    Public Function DeleteAll(ByVal Category As Object) As Boolean
        Try

            'Call local object
            '******************
            If _Agora.System.WebServiceMode = False Then
                Return _Agora.LocalClient.DTO.TreeHierarchy.DeleteAll(CInt(Category))
            End If

            'Update the tree
            '****************
            Return _Agora.WebService.TreeHierarchyDeleteAll(_Agora.System.SessionID, CInt(Category))

        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            Return False
        End Try
    End Function

#End Region

#Region "Add"

    ''' <summary>
    ''' Add to a Tree hierarchy any items not already in the tree.
    ''' </summary>
    ''' <param name="List"></param>
    ''' <returns></returns>
    ''' <remarks>
    '''  Has a valid TreeHierarchyItem.TreeHierarchyDef which has <br/>
    '''  - TreeHierarchyDef.Category populated<br/>
    '''  - SystemCategory valid per tblFENTENOCategory<br/>
    '''  - Category not marked as being deleted.<br/>
    ''' Has a valid TreeHierarchyItem.FentenoTree which has <br/>
    '''  - TreeHierarchyDef.SystemTableID populated<br/>
    '''  - SystemTableID valid per tblFENTENOTable<br/>
    ''' Has a valid TreeHierarchyItem.FentenoItem which has a valid GENERIC_PRODUCT row.
    ''' </remarks>
    Public Function Add(ByRef List As csDtoTreeHierarchyList) As Boolean
        ' Add is the only writer here that copies the stub list back into List after the call.
        ' Update and Delete leave List as it was sent.
        Dim blnRet As Boolean
        Dim oWSDtoTreeHierarchyList As Agora.WS.Stubs.Alrivik.csDtoTreeHierarchyList
        Try

            'Call local object
            '******************
            If _Agora.System.WebServiceMode = False Then
                ' The local engine works directly on the caller's list.
                Return _Agora.LocalClient.DTO.TreeHierarchy.Add(List)
            End If

            'Update the tree
            '****************
            oWSDtoTreeHierarchyList = New Agora.WS.Stubs.Alrivik.csDtoTreeHierarchyList
            ' Copy the caller's list into the stub type so it can be serialised for the
            ' service.
            _Agora.Library.CloneObject(List, oWSDtoTreeHierarchyList)
            blnRet = _Agora.WebService.TreeHierarchyAdd(_Agora.System.SessionID, oWSDtoTreeHierarchyList)
            ' Copying back keeps List in step with the stub object after the call, matching
            ' the local path, which works on List itself.
            _Agora.Library.CloneObject(oWSDtoTreeHierarchyList, List)
            Return blnRet

        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            Return False
        End Try
    End Function

#End Region

#Region "Update"

    ''' <summary>
    ''' Finds Delta of List and the Tree Hierarchy. Updates tree with <br/>
    ''' Any items in List that are not already in the tree.<br/>
    ''' Any items in the tree that are not in List.<br/>
    ''' </summary>
    ''' <param name="List"></param>
    ''' <returns></returns>
    ''' <remarks>
    '''  Has a valid TreeHierarchyItem.TreeHierarchyDef which has <br/>
    '''  - TreeHierarchyDef.Category populated<br/>
    '''  - SystemCategory valid per tblFENTENOCategory<br/>
    '''  - Category not marked as being deleted.<br/>
    ''' Has a valid TreeHierarchyItem.FentenoTree which has <br/>
    '''  - TreeHierarchyDef.SystemTableID populated<br/>
    '''  - SystemTableID valid per tblFENTENOTable<br/>
    ''' Has a valid TreeHierarchyItem.FentenoItem which has a valid GENERIC_PRODUCT row.<br/>
    ''' ListPosition is ignored.
    ''' </remarks>
    Public Function Update(ByRef List As csDtoTreeHierarchyList) As Boolean
        ' As with Delete, the web path sends a copy of List and never writes back into it.
        Dim oWSDtoTreeHierarchyList As Agora.WS.Stubs.Alrivik.csDtoTreeHierarchyList
        Try

            'Call local object
            '******************
            If _Agora.System.WebServiceMode = False Then
                Return _Agora.LocalClient.DTO.TreeHierarchy.Update(List)
            End If

            'Update the tree
            '****************
            oWSDtoTreeHierarchyList = New Agora.WS.Stubs.Alrivik.csDtoTreeHierarchyList
            _Agora.Library.CloneObject(List, oWSDtoTreeHierarchyList)
            Return _Agora.WebService.TreeHierarchyUpdate(_Agora.System.SessionID, oWSDtoTreeHierarchyList)

        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            Return False
        End Try
    End Function

#End Region

#End Region

End Class
