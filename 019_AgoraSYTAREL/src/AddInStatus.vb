Option Explicit On 
Option Strict On
''' <summary>
''' Flags about the last attempt to get the add-in, written out by ToString as a text report.
''' </summary>
Public Class AddInStatus
    ' is Addin installed when we try to get the Office Extension ??
    Public IsAddInGetAttempted As Boolean
    Public IsInstalledWhenAddinGetWasAttempted As Boolean
    Public IsInstalledForced As Boolean
    Public IsLoggedOnWhenAddinGetWasAttempted As Boolean

    Public Overrides Function ToString() As String
        Dim sb As New System.Text.StringBuilder
        sb.Append("=============")
        sb.Append(vbCrLf)
        sb.Append("Add in Status")
        sb.Append(vbCrLf)
        sb.Append("=============")
        sb.Append(vbCrLf)
        sb.Append("IsAddInGetAttempted : ")
        sb.Append(Me.IsAddInGetAttempted.ToString)
        sb.Append(vbCrLf)
        sb.Append("IsInstalledWhenAddinGetWasAttempted : ")
        sb.Append(Me.IsInstalledWhenAddinGetWasAttempted.ToString)
        sb.Append(vbCrLf)
        sb.Append("IsLoggedOnWhenAddinGetWasAttempted : ")
        sb.Append(Me.IsLoggedOnWhenAddinGetWasAttempted.ToString)
        sb.Append(vbCrLf)
        sb.Append("IsInstalledForced : ")
        sb.Append(Me.IsInstalledForced.ToString)
        sb.Append(vbCrLf)
        ' Read live from SytarelMain.oExcel.XL when the report is built, unlike the stored flags
        ' above, so it may disagree with them. The report ends without a line break.
        sb.Append("XL is Logged On : ")
        sb.Append(SytarelMain.oExcel.XL.IsLoggedOn.ToString)
        Return sb.ToString
    End Function
End Class
