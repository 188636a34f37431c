Imports System.Xml
Imports Agora.Engine

''' <summary>
''' The query designer's SQL tab: the query's SQL text, the server's feedback on it, and the rows
''' that executing it returns.
''' </summary>
Public Class QuerySqlControl

    Private _agora As Gateway.csAgora
    Private _isExecuteInProgress As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub Initialise(ByVal agora As Gateway.csAgora)
        _agora = agora
    End Sub

    ''' <summary>
    ''' The SQL text, with line breaks as single line feeds as QueryDefinitionForm keeps them.
    ''' </summary>
    Public Property SQL() As String
        Get
            Return rtbQuerySql.Text.Replace(Chr(13) & Chr(10), Chr(10))
        End Get
        Set(ByVal value As String)
            rtbQuerySql.Text = value
        End Set
    End Property

    Public ReadOnly Property IsExecuteInProgress() As Boolean
        Get
            Return _isExecuteInProgress
        End Get
    End Property

    ''' <summary>
    ''' Asks the server to validate the SQL. Returns False when it gives feedback, which is handed
    ''' back for DisplaySqlError. An empty text has nothing to validate.
    ''' </summary>
    Public Function ValidateSql(ByRef feedback As csDtoQueryFeedBackList) As Boolean
        feedback = Nothing
        If Trim(Me.SQL) = "" Then Return True
        feedback = _agora.Fenteno.Query.ValidateSQL(Me.SQL)
        Return Not CommonUIBase.CheckFeedback(feedback, False)
    End Function

    Public Sub DisplaySqlError(ByVal feedback As csDtoQueryFeedBackList)
        Dim messages As New List(Of String)
        If feedback IsNot Nothing AndAlso feedback.Item IsNot Nothing Then
            For Each item As csDtoQueryFeedBackItem In feedback.Item
                messages.Add(item.UserMessage)
            Next
        End If
        lblError.Text = String.Join(" ", messages.ToArray())
        lblError.Visible = True
    End Sub

    Public Sub ClearError()
        lblError.Text = ""
        lblError.Visible = False
    End Sub

    ''' <summary>
    ''' Runs the SQL through the server and shows the rows it returns; feedback is shown as the
    ''' error instead.
    ''' </summary>
    Public Sub Execute()
        If _isExecuteInProgress Then Exit Sub
        _isExecuteInProgress = True
        Try
            ClearError()
            dgvResult.Rows.Clear()
            dgvResult.Columns.Clear()
            Dim recordSet As csDtoRecordSet = Nothing
            Dim feedback As csDtoQueryFeedBackList = _agora.Fenteno.Query.ExecuteSQL(Me.SQL, recordSet)
            If CommonUIBase.CheckFeedback(feedback, False) Then
                DisplaySqlError(feedback)
                Exit Sub
            End If
            If recordSet Is Nothing OrElse recordSet.Columns.Item Is Nothing Then Exit Sub
            For Each column As csDtoRecordSetColumnItem In recordSet.Columns.Item
                dgvResult.Columns.Add(column.CodePath, column.Header)
            Next
            If recordSet.Item Is Nothing Then Exit Sub
            For Each row As csDtoRecordSetItem In recordSet.Item
                dgvResult.Rows.Add(row.Value)
            Next
        Finally
            _isExecuteInProgress = False
        End Try
    End Sub

    Public Sub Persist(ByVal w As XmlTextWriter)
        w.WriteStartElement("QuerySqlControl")
        w.WriteElementString("n1", splMain.SplitterDistance.ToString())
        w.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Reads until the end of QuerySqlControl.
    ''' </summary>
    Public Sub Restore(ByVal r As XmlTextReader)
        While r.Read()
            Select Case r.NodeType
                Case XmlNodeType.Element
                    If r.Name = "n1" Then splMain.SplitterDistance = CInt(r.ReadElementString())
                Case XmlNodeType.EndElement
                    If r.Name = "QuerySqlControl" Then Exit While
            End Select
        End While
    End Sub

End Class
