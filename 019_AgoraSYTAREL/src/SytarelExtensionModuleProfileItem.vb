''' <summary>
''' One named setting of a profile detail, with a value, a key and a mandatory flag that starts as
''' True. Clone copies the four fields with MemberwiseClone. Equals compares all four fields, and a
''' Nothing argument throws.
''' </summary>
Public Class SytarelExtensionModuleProfileItem
    Implements ICloneable

    Public Name As String = ""
    Public Value As String = ""
    Public Key As String = ""
    Public IsMandatory As Boolean = True

    Public Function Clone() As Object Implements System.ICloneable.Clone

        Return MemberwiseClone()

    End Function

    Public Overloads Function Equals(ByVal o As SytarelExtensionModuleProfileItem) As Boolean

        If Me.Name <> o.Name Then Return False
        If Me.Value <> o.Value Then Return False
        If Me.IsMandatory <> o.IsMandatory Then Return False
        If Me.Key <> o.Key Then Return False

        Return True

    End Function

End Class
