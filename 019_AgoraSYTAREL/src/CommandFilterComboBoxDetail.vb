Option Strict On

Imports Agora.Console

Public Class CommandFilterComboBoxDetail
    Inherits Command


    Private Const _Text As String = "Basic"
    Private Const _AccessKey As Char = "B"c

    Private _ConnectionIndex As Integer


    Public Sub New(ByVal ConnectionIndex As Integer)
        MyBase.New()

        Text = oNeedle.String.AccessKeyApply(_Text, _AccessKey)

        _ConnectionIndex = ConnectionIndex

    End Sub


    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property


    Public Overrides Function Execute() As Boolean

        ' Tag is passed to the filter as text. Any exception from the filter click is logged,
        ' and the command then returns False.
        Try
            Connection.Filter.Click(CStr(Me.Tag))
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
            Return False
        End Try

        Return True

    End Function

End Class
