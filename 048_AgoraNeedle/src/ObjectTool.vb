Option Strict On

Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Soap

Public Class ObjectTool

    ''' -----------------------------------------------------------------------------
    ''' Procedure:  SerialiseToFile
    ''' Description:    Serialises a class to a soap structured
    '''                 semi legalable file.
    '''                 Usefull for noraml config files when
    '''                 an hard to read propriatory structure is not required
    ''' Arguments:  FileName:   Full path filename
    '''             o:          The Object to be serialised
    ''' -----------------------------------------------------------------------------

    Public Sub SerialiseToFile( _
            ByVal FileName As String, _
            ByVal o As Object)

        Using fs As FileStream = New FileStream(FileName, FileMode.Create)
            Dim sc As StreamingContext = New StreamingContext(StreamingContextStates.File)
            Dim sf As SoapFormatter = New SoapFormatter(Nothing, sc)
            sf.Serialize(fs, o)
            fs.Close()
        End Using

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' Procedure:  DeserialiseFromFile
    ''' Description:    Deserialises a class from the soap structured
    '''             file.
    ''' Arguments:  FileName:   Full path filename
    ''' -----------------------------------------------------------------------------

    Public Function DeserialiseFromFile( _
            ByVal FileName As String) As Object

        Dim fs As FileStream
        Dim sc As StreamingContext
        Dim sf As SoapFormatter
        fs = Nothing
        Try
            fs = New FileStream(FileName, FileMode.Open)
            sc = New StreamingContext(StreamingContextStates.File)
            sf = New SoapFormatter(Nothing, sc)
            Return sf.Deserialize(fs)
        Catch
        Finally
            If fs IsNot Nothing Then
                fs.Close()
            End If
        End Try

    End Function

    Public Function IsEqual(ByVal a() As Byte, ByVal b() As Byte) As Boolean

        If a Is Nothing And b Is Nothing Then

            Return True

        End If

        If a Is Nothing And Not b Is Nothing Then

            Return False

        End If

        If Not a Is Nothing And b Is Nothing Then

            Return False

        End If

        If a.Length <> b.Length Then

            Return False

        End If

        For i As Integer = 0 To a.Length - 1
            If a(i) <> b(i) Then
                Return False
            End If
        Next i

        Return True

    End Function

    ''' -----------------------------------------------------------------------------
    ''' Procedure:  AppendArray
    ''' Description:    Appends two arrays together
    ''' -----------------------------------------------------------------------------

    Public Function AppendArray( _
            ByVal a() As String, _
            ByVal b() As String) As String()

        If a Is Nothing Then

            If b Is Nothing Then

                Return Nothing

            Else

                Return DirectCast(b.Clone, String())

            End If

        End If

        If Not b Is Nothing Then

            Dim iLength As Integer = a.Length

            ReDim Preserve a(iLength + b.Length - 1)

            b.CopyTo(a, iLength)

        End If

        Return DirectCast(a.Clone, String())

    End Function

    ''' -----------------------------------------------------------------------------
    ''' Procedure:  AppendArrayList
    ''' Description:    Appends an ArrayList to other
    ''' Arguments:  ByVal SourceArrayList As ArrayList
    '''             ByRef DestinationArrayList As ArrayList
    ''' -----------------------------------------------------------------------------

    Public Function AppendArrayList( _
            ByVal SourceArrayList As ArrayList, _
            ByRef DestinationArrayList As ArrayList) As Boolean

        If SourceArrayList Is Nothing Then
            Return False
        End If

        If DestinationArrayList Is Nothing Then
            Return False
        End If

        For i As Integer = 0 To SourceArrayList.Count - 1
            DestinationArrayList.Add(SourceArrayList.Item(i))
        Next

        Return True

    End Function

    Public Function FindIndexOfTextInListView( _
            ByVal lv As ListView, _
            ByVal Text As String) As Integer

        For i As Integer = 0 To lv.Items.Count - 1
            If lv.Items(i).Text = Text Then
                Return i
            End If
        Next

        Return -1

    End Function

    Public Sub ImageListCopyAllImages( _
            ByVal Source As ImageList, _
            ByVal Destination As ImageList)

        If Source Is Destination Then Exit Sub
        If Source Is Nothing Then Exit Sub
        If Destination Is Nothing Then Exit Sub

        For i As Integer = 0 To Source.Images.Count - 1
            Destination.Images.Add( _
                Source.Images.Item(i))
        Next i

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' Procedure:  TreeViewFindNodeAncestry
    ''' Description: Resursively returns all the ancestros of a tree node
    ''' -----------------------------------------------------------------------------

    Public Sub TreeViewFindNodeAncestry(ByVal n As TreeNode, ByRef Nodes() As TreeNode)

        ' Nodes array is returned with all ancestors of the node on return
        ' The top node is in the first position 0

        Try
            ReDim Nodes(n.Level)
            TreeViewFindNodeAncestryHelper(n, Nodes, n.Level)
        Catch
        End Try

    End Sub

    Private Sub TreeViewFindNodeAncestryHelper( _
            ByVal n As TreeNode, _
            ByVal Nodes() As TreeNode, _
            ByVal Level As Integer)

        Try
            Nodes(Level) = n
            If Level <> 0 Then
                TreeViewFindNodeAncestryHelper(n.Parent, Nodes, Level - 1)
            End If
        Catch
        End Try

    End Sub

End Class
