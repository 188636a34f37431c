' Forwards calls to two named macros through a late-bound application object's Run method, passing
' a communication object to one and returning the inverted result of the other.
Option Explicit On

Imports VB = Microsoft.VisualBasic

Public Interface IVBM631Patch
    Sub PassCommunicationObject(XLApp As Object, Stuff As Object)
    Function RunDataSend(XLApp As Object, setupfile As String, somenumber As Short) As Boolean
End Interface

Public Class VBM631Patch
    Implements LsAgVBM.IVBM631Patch


    Sub PassCommunicationObject(XLApp As Object, Stuff As Object) Implements LsAgVBM.IVBM631Patch.PassCommunicationObject
        XLApp.Run("PassXlCommunicationObject", Stuff)
    End Sub

    Function RunDataSend(XLApp As Object, setupfile As String, somenumber As Short) As Boolean Implements LsAgVBM.IVBM631Patch.RunDataSend
        ' Returns True when the macro's returned value is False.
        Return Not XLApp.Run("AgXLB_DataSend", setupfile, somenumber)
    End Function


End Class
