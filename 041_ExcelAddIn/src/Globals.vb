' Holds one ThisAddIn instance in a shared field that can be assigned only once and read anywhere
' in the assembly.
Option Explicit On
Option Strict On

Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Interop.Excel
''' <summary>
''' This class provides globally accessible variables. 
''' </summary>
<System.Diagnostics.DebuggerNonUserCode()> _
Friend NotInheritable Class Globals

    Private Shared _ThisAddIn As ThisAddIn
    Friend Shared Property ThisAddIn() As ThisAddIn
        Get
            Return _ThisAddIn
        End Get
        Set(ByVal value As ThisAddIn)
            ' Any assignment after a non-Nothing value throws, even the same instance, while
            ' assigning Nothing leaves the field open for a later set.
            If _ThisAddIn Is Nothing Then
                _ThisAddIn = value
            Else
                Throw New NotSupportedException()
            End If
        End Set
    End Property

End Class
