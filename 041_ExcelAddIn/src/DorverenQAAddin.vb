' Builds a custom Excel ribbon from XML embedded in the assembly and routes every ribbon callback
' to Excel macros through Application.Run. GetCustomUI supplies the markup, and ribbonLoaded keeps
' the ribbon interface that RibbonReflesh later invalidates. Button clicks run the macro named in
' the control's Tag, while the enabled, visible and label callbacks ask macros in LsAgXLB.xla,
' passing the control Id. Application must be assigned before Office fires any callback.
Imports System
Imports System.IO

<System.Runtime.InteropServices.ComVisible(True)> _
Public Class DorverenQAAddin
    Implements Microsoft.Office.Core.IRibbonExtensibility
    Private ribbon As Microsoft.Office.Core.IRibbonUI
    Public Application As Microsoft.Office.Interop.Excel._Application


    Public Function GetCustomUI(ByVal ribbonID As String) As String Implements Microsoft.Office.Core.IRibbonExtensibility.GetCustomUI
        ' The resource name is matched ignoring case, and if no embedded resource matches, Nothing
        ' is returned to Office.
        Return GetResourceText("ExcelAddIn.DorverenQAAddin.xml")
    End Function

    Public Function getImage(ByVal ImageName As String) As System.Drawing.Bitmap
        Return My.Resources.RibbonImage.ResourceManager.GetObject(ImageName)
    End Function
    Public Sub ribbonLoaded(ByVal ribbonUI As Microsoft.Office.Core.IRibbonUI)
        ' Until Office calls this, ribbon is Nothing, so RibbonReflesh depends on this having run
        ' first.
        Me.ribbon = ribbonUI
    End Sub
    'OnAction
    Public Sub BtnOnActionCallXL(ByVal Ctrl As Microsoft.Office.Core.IRibbonControl)
        With Ctrl
            ' Tag holds the macro name; for each listed Id, with or without the TB_ prefix, the
            ' bare name is passed as the argument, so "TB_Cube" runs Tag with "Cube", while any
            ' other Id runs Tag with no argument.
            Select Case .Id
                Case "Summary", "TB_Summary"
                    Application.Run(.Tag, "Summary")
                Case "Transactions", "TB_Transactions"
                    Application.Run(.Tag, "Transactions")
                Case "Cube", "TB_Cube"
                    Application.Run(.Tag, "Cube")
                Case "Workbook", "TB_Workbook"
                    Application.Run(.Tag, "Workbook")
                Case "Worksheet", "TB_Worksheet"
                    Application.Run(.Tag, "Worksheet")
                Case "Range", "TB_Range"
                    Application.Run(.Tag, "Range")
                Case Else
                    Application.Run(.Tag)
            End Select
        End With
    End Sub

    Public Sub RibbonReflesh()
        ' Invalidate makes Office call the get callbacks again, so each control's state is fetched
        ' anew from the macros.
        ribbon.Invalidate()
    End Sub

    Public Function getVisionMenuEnabled(ByVal control As Microsoft.Office.Core.IRibbonControl) As Boolean
        Return Application.Run("'LsAgXLB.xla'!AgXLB_GetVisionMenuEnabled")
    End Function


    Public Function GetShowLabelXL(ByVal control As Microsoft.Office.Core.IRibbonControl) As String
        ' Run returns an Object, which late binding converts to the declared return type.
        Return Application.Run("'LsAgXLB.xla'!AgXLB_GetShowLabelXL", control.Id)
    End Function

    Public Function getControlEnabled(ByVal control As Microsoft.Office.Core.IRibbonControl) As Boolean
        Return Application.Run("'LsAgXLB.xla'!AgXLB_GetControlEnabled", control.Id)
    End Function

    Public Function getControlVisible(ByVal control As Microsoft.Office.Core.IRibbonControl) As Boolean
        Return Application.Run("'LsAgXLB.xla'!AgXLB_GetControlVisible", control.Id)
    End Function

    Private Shared Function GetResourceText(ByVal resourceName As String) As String
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim resourceNames() As String = asm.GetManifestResourceNames()
        For i As Integer = 0 To resourceNames.Length - 1
            If String.Compare(resourceName, resourceNames(i), StringComparison.OrdinalIgnoreCase) = 0 Then
                Using resourceReader As StreamReader = New StreamReader(asm.GetManifestResourceStream(resourceNames(i)))
                    If resourceReader IsNot Nothing Then
                        Return resourceReader.ReadToEnd()
                    End If
                End Using
            End If
        Next
        ' Reached only when no manifest resource name matches.
        Return Nothing
    End Function

End Class
