Option Explicit On 
Option Strict On


Namespace Sample2
''' <summary>
''' Sample screen with three buttons. Each one clears lvResults and refills it from an
''' oAgora.Fenteno.Query call, or shows the engine's feedback messages instead.
''' </summary>
Public Class wnSample4
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

  ''' <summary>
  ''' Replaced by the first two handlers on every click. The super values handler does not use it.
  ''' </summary>
  Private Query As New Agora.Engine.csDtoQueryItem

  Private Sub cmShowSuperFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmShowSuperFields.Click

    Dim i As Integer
    Dim FeedBackList As Agora.Engine.csDtoQueryFeedBackList
    Dim FieldList As New Agora.Engine.csDtoFieldList
    Dim ListViewItem As system.windows.Forms.ListViewItem

    Try

      ' Clear the ListView
      lvResults.Clear()
      ' ListView.Clear removes the columns as well as the items, so each handler re-adds its own
      ' column set after the call.
      lvResults.View = System.Windows.Forms.View.Details

      'Call the function.
      Query = New Agora.Engine.csDtoQueryItem(Agora.Engine.csDtoQuery.LS_QUERY_MODE.IS_SUMMARY_REPORT, "SS5")

      ' FeedBackList must not be Nothing. A Nothing Item array on it means no messages, and only
      ' then is FieldList shown. Any exception here is reported by the Catch below.
      FeedBackList = oAgora.Fenteno.Query.MandatoryFiltersGet(Query, True, FieldList)

      ' In order to check the feedback data we must see if the item array exists.
      If FeedBackList.Item Is Nothing Then
        ' Add the columns.
        lvResults.Columns.Add("CodePath", 180, HorizontalAlignment.Left)
        lvResults.Columns.Add("Description", 180, HorizontalAlignment.Left)
        lvResults.Columns.Add("FilterMode", 180, HorizontalAlignment.Left)

        'Iterate through the reply objects
        If FieldList.Item Is Nothing Then
          ' An empty reply leaves the column headers with no rows.
          Exit Sub
        End If

        For i = 0 To UBound(FieldList.Item)

          ListViewItem = lvResults.Items.Add(FieldList.Item(i).CodePath)
          ListViewItem.SubItems.Add(FieldList.Item(i).Description)
          ListViewItem.SubItems.Add((FieldList.Item(i).Rules.FilterMode).ToString)

        Next

      Else
        'Iterate through the error reply objects
        For i = 0 To FeedBackList.Item.Length - 1
          'Process i Taking into account Code and Data values.
          MsgBox(FeedBackList.Item(i).UserMessage & vbLf & FeedBackList.Item(i).DeveloperMessage)
        Next

      End If
    Catch err As Exception
      ' Names the failing handler, e.g. "Sample2.wnSample4.cmShowSuperFields_Click", followed by
      ' the exception message.
      oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, err.Message)
    End Try

  End Sub

  Private Sub cmShowMandatoryFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmShowMandatoryFilters.Click

    Dim i As Integer
    Dim FieldList As Agora.Engine.csDtoFieldList = Nothing
    Dim ListViewItem As system.windows.Forms.ListViewItem
    Dim FeedBackList As Agora.Engine.csDtoQueryFeedBackList = Nothing

    Try

      ' Clear the ListView
      lvResults.Clear()
      lvResults.View = System.Windows.Forms.View.Details

      'Call the function.
      Query = New Agora.Engine.csDtoQueryItem(Agora.Engine.csDtoQuery.LS_QUERY_MODE.IS_SUMMARY_REPORT, "SS5")
      ' Restricts the defaults to the business unit held in BusinessUnit, under the "DbC" filter.
      Query.FilterList.Add("DbC", BusinessUnit)
      Query.TableCode = "CA"

      FeedBackList = oAgora.Fenteno.Query.MandatoryFiltersGet(Query, False, FieldList)

      ' In order to check the feedback data we must see if the item array exists.
      If FeedBackList.Item Is Nothing Then

        ' Add the columns.
        lvResults.Columns.Add("CodePath", 180, HorizontalAlignment.Left)
        lvResults.Columns.Add("Description", 180, HorizontalAlignment.Left)
        lvResults.Columns.Add("FilterMode", 100, HorizontalAlignment.Left)
        lvResults.Columns.Add("Default From Value", 100, HorizontalAlignment.Left)
        lvResults.Columns.Add("Default To Value", 100, HorizontalAlignment.Left)

        'Iterate through the reply objects
        If FieldList.Item Is Nothing Then
          Exit Sub
        End If

        For i = 0 To UBound(FieldList.Item)
          ListViewItem = lvResults.Items.Add(FieldList.Item(i).CodePath)
          ListViewItem.SubItems.Add(FieldList.Item(i).Description)
          ListViewItem.SubItems.Add((FieldList.Item(i).Rules.FilterMode).ToString)
          ' Index 0 fills "Default From Value" and index 1 fills "Default To Value". A field with
          ' fewer than two defaults throws here, the Catch reports it, and the remaining rows are
          ' not added.
          ListViewItem.SubItems.Add(FieldList.Item(i).DefaultValue(0))
          ListViewItem.SubItems.Add(FieldList.Item(i).DefaultValue(1))

        Next

      Else
        'Iterate through the error reply objects
        For i = 0 To FeedBackList.Item.Length - 1
          'Process i Taking into account Code and Data values.

          MsgBox(FeedBackList.Item(i).UserMessage & vbLf & FeedBackList.Item(i).DeveloperMessage)
        Next

      End If
    Catch err As Exception
      oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, err.Message)
    End Try

  End Sub

  Private Sub cmShowSuperValues_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmShowSuperValues.Click

    Dim i As Integer
    Dim ListViewItem As system.windows.Forms.ListViewItem
    Dim QueryFieldValueList As Agora.Engine.csDtoQuerySuperFieldValueList = Nothing
    Dim FeedBackList As Agora.Engine.csDtoQueryFeedBackList

    Try

      ' Clear the ListView
      lvResults.Clear()
      lvResults.View = System.Windows.Forms.View.Details

      'Call the function.
      FeedBackList = oAgora.Fenteno.Query.SuperFieldValuesGet("SS5", QueryFieldValueList)

      ' In order to check the feedback data we must see if the item array exists.
      If FeedBackList.Item Is Nothing Then
        'Iterate through the reply objects

        ' Add the columns
        lvResults.Columns.Add("CodePath", 180, HorizontalAlignment.Left)
        lvResults.Columns.Add("Code", 180, HorizontalAlignment.Left)
        lvResults.Columns.Add("Description", 180, HorizontalAlignment.Left)

        If QueryFieldValueList.Item Is Nothing Then
          Exit Sub
        End If

        For i = 0 To UBound(QueryFieldValueList.Item)

          ListViewItem = lvResults.Items.Add(QueryFieldValueList.Item(i).CodePath)
          ListViewItem.SubItems.Add(QueryFieldValueList.Item(i).Code)
          ListViewItem.SubItems.Add(QueryFieldValueList.Item(i).Description)

        Next

      Else
        'Iterate through the error reply objects
        For i = 0 To FeedBackList.Item.Length - 1
          'Process i Taking into account Code and Data values.

          MsgBox(FeedBackList.Item(i).UserMessage & vbLf & FeedBackList.Item(i).DeveloperMessage)
        Next

      End If

    Catch err As Exception
      ' Unlike the other handlers, this one shows only the exception message, without the method
      ' name.
      MsgBox(err.Message)
    End Try

  End Sub

End Class
End Namespace
