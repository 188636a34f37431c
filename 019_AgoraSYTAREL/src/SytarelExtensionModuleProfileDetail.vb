''' <summary>
''' Holds one extension module's profile detail: an initialised flag, a version number and an
''' ordered list of name, value and key items. Clone makes a deep copy by cloning each item into a
''' new list, so editing the copy leaves the original unchanged. Equals compares the flag, the
''' version and the count, then each item by position, so the same items in another order are not
''' equal.
''' </summary>
Public Class SytarelExtensionModuleProfileDetail
    Implements ICloneable

    Public IsInitialised As Boolean = False
    Public Version As Integer = 0
    Public Item As New List(Of SytarelExtensionModuleProfileItem)

    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim ReturnVal As SytarelExtensionModuleProfileDetail = DirectCast(Me.MemberwiseClone(), SytarelExtensionModuleProfileDetail)
        ReturnVal.Item = New List(Of SytarelExtensionModuleProfileItem)
        For ItemIndex As Integer = 0 To Item.Count - 1
            ReturnVal.Item.Add(DirectCast(Item(ItemIndex).Clone(), SytarelExtensionModuleProfileItem))
        Next

        Return ReturnVal

    End Function

    ''' <summary>
    ''' Compares items by index over this instance's count. Details whose item counts differ
    ''' are not equal.
    ''' </summary>
    Public Overloads Function Equals(ByVal o As SytarelExtensionModuleProfileDetail) As Boolean

        If (Me.IsInitialised <> o.IsInitialised) Then Return False
        If (Me.Version <> o.Version) Then Return False
        If (Me.Item.Count <> o.Item.Count) Then Return False
        For ItemIndex As Integer = 0 To Me.Item.Count - 1
            If Me.Item(ItemIndex).Equals(o.Item(ItemIndex)) = False Then Return False
        Next

        Return True

    End Function

End Class
