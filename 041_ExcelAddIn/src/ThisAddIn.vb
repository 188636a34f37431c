''' <summary>
''' The add-in that Excel loads: Excel creates it with its host services, calls Initialize, asks it for
''' its ribbon and then raises Startup.
''' </summary>
Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    Friend Application As Microsoft.Office.Interop.Excel.Application

    Public Sub New(ByVal hostContext As System.IServiceProvider)
        MyBase.New(hostContext)
    End Sub

    Public Overrides Sub Initialize()
        MyBase.Initialize()
        Me.Application = CType(Me.GetHostItem(GetType(Microsoft.Office.Interop.Excel.Application), "Application"), Microsoft.Office.Interop.Excel.Application)
        Globals.ThisAddIn = Me
    End Sub

    ' The ribbon's callbacks all go through Application.Run, so it gets the Application first.
    Protected Overrides Function CreateRibbonExtensibilityObject() As Microsoft.Office.Core.IRibbonExtensibility
        Dim ribbon As New DorverenQAAddin()
        ribbon.Application = Me.Application
        Return ribbon
    End Function

End Class
